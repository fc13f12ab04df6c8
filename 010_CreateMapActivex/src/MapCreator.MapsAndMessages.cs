/*
 * Manages a map-editing control that places camera and door-reader labels on a map image, keeps a
 * tree of linked maps, and drives live and hover video. Device IDs take the form "server-index":
 * the part before the first "-" is the key into htServerList, and the part after it is a short key
 * into that server's device table. showDeviceVideo and treeCamera_MouseMove use this lookup to
 * find a camera, fill the codec and connection settings, and then start vcLiveVideo or the spot
 * window. setMapObject fills picMap with labels and link boxes from a MapInfo, and setDeviceImage
 * chooses each label's icon. All dialogs share the CTRLNAME caption, while caught exceptions are
 * written to the log and not shown on screen.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;

using ZTreeViewControl;
using LorlaTra.CamData;
using LorlaTra.Map;
using PelneMex;
using openCamCtrl;

namespace CreateMapActivex
{
    /// <summary>
    /// Summary description for MapCreator.
    /// </summary>
    public partial class MapCreator : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Raises the tree live-video handler for the selected node and enables btnLarge, then
        /// starts camera video only when that node carries a device.
        /// </summary>
        private void playLiveVideo()
        {
            OnTreeLiveVideo_Clicked(treeCamera.SelectedNode);
            this.btnLarge.Enabled = true;
            // showDeviceVideo reads SelectedNode.Tag and casts it to DeviceInfo without checking
            // it, so this guard keeps a null or empty node from reaching it.
            if (treeCamera.SelectedNode != null && treeCamera.SelectedNode.Tag != null && treeCamera.SelectedNode.Tag.ToString() != "")
            {
                showDeviceVideo();
            }
        }

        #region ====global methods====

        public String getMapFileName()
        {
            return (sMapFileName);
        }

        /// <summary>
        /// Gives the short name used in the save prompt built by showSaveQueryBox.
        /// </summary>
        public String getShortMapFileName()
        {
            if (sMapFileName != null)
            {
                // This returns the text after the last backslash or slash. Example: "C:\maps\floor1.map"
                // gives "floor1.map". With no separator, LastIndexOfAny returns -1, so the whole
                // string comes back.
                return (sMapFileName.Substring((sMapFileName.LastIndexOfAny(new char[] { '\\', '/' }) + 1)));
            }
            // Returned when no map path has been stored yet, so callers that build text from the
            // result get no file name.
            return (null);
        }

        /// <summary>
        /// Getter and setter for bSave, so the host can read and change the flag.
        /// </summary>
        public bool getMapSave()
        {
            return (bSave);
        }

        public void setMapSave(bool pbSave)
        {
            this.bSave = pbSave;
        }

        /// <summary>
        /// DCF-194
        /// </summary>
        public bool loadMap(string psMapFile)
        {
            if (File.Exists(psMapFile))
            {
                // The path is stored before setMapInfo runs, so getMapFileName returns the new
                // path from here on, even if setMapInfo throws.
                sMapFileName = psMapFile;
                setMapInfo();
                return true;
            }
            else
            {
                // Clearing both the child controls and the image removes the labels and link boxes
                // that setMapObject added for the previous map. No stale devices stay on screen.
                picMap.Controls.Clear();
                picMap.Image = null;
                return false;
            }
        }

        /// <summary>
        /// Returns true only when the selected node is a camera whose server is a VidZerver with a
        /// non-null IP. On that path the camera's settings are copied into the shared fields that
        /// init and showMapVideo read. Device types other than Camera, and unknown servers, return
        /// false without any message.
        /// </summary>
        private bool showDeviceVideo()
        {
            int liCamIndex = -1;
            TreeNode node = this.treeCamera.SelectedNode;
            DeviceInfo pobjDeviceInfo = (DeviceInfo)node.Tag;

            if (pobjDeviceInfo.GetDeviceType().Equals(DeviceType.Camera))
            {
                string lsCamId = pobjDeviceInfo.getDeviceId();

                // getServerObj keys htServerList by the part of the camera ID before the "-". For
                // example, "srv1-3" looks up "srv1".
                ServerInfo lobjServer = getServerObj(lsCamId);
                if (lobjServer != null && lobjServer.getServerType().Equals(ServerType.VidZerver))
                {
                    // The chained assignment writes strCurrZerverIP before the null check, so even
                    // a null IP replaces the previously stored server address.
                    string lsServer = strCurrZerverIP = lobjServer.getServerIP();
                    if (lsServer != null)
                    {
                        Hashtable lhtCameras = lobjServer.getDevices();
                        // The foreach casts every key to short and every value to CameraInfo. If
                        // no camera ID matches, the index, name, brand, PTZ and codec fields keep
                        // their values from the last lookup, and init below still runs with them.
                        foreach (short lsCamKey in lhtCameras.Keys)
                        {
                            CameraInfo lobjCamInfo = ((CameraInfo)lhtCameras[lsCamKey]);
                            if (lobjCamInfo.getCameraId().Equals(lsCamId))
                            {
                                // The index is written to both the local and the shared
                                // siCamIndex. showMapVideo later tests siCamIndex > -1.
                                liCamIndex = siCamIndex = lobjCamInfo.getCameraIndex();
                                CURRCAMERANAME = lobjCamInfo.getCameraName();
                                currCameraBrand = lobjCamInfo.CAMERA_COMPANY;
                                bPTZ = lobjCamInfo.getPTZ();
                                bMegaPixelCamera = lobjCamInfo.MEGAPIXEL_CAMERA;
                                iFishEyeCam = lobjCamInfo.FISHEYE_CAMERA;
                                // Sets CurrCodec, which the init call below passes to the player.
                                setCurrentCodec(lobjCamInfo);
                                break;
                            }
                        }

                        // The login comes from the server entry, not the camera, so all cameras on
                        // one server share these credentials.
                        strUserName = lobjServer.getUsername();
                        strPassword = lobjServer.getPassword();

                        vcLiveVideo.init(0, CommonLib.ProtocolPrefix, strUserName, strPassword, strCurrZerverIP, siCamIndex.ToString(), CURRCAMERANAME, currCameraBrand, "", "", siFrameRate, "", bPTZ, bUseIpp, bMegaPixelCamera, iFishEyeCam, null, CurrCodec, CommonLib.PlayerMode.Live);
                        vcLiveVideo.ShowButtons(true, true, false, true, false, false, true, false);
                        vcLiveVideo.setViewerType((short)ViewerType);
                        // The flag is set before showMapVideo, which resets it to false when
                        // siCamIndex is negative or the server IP is empty.
                        IsPlayingVideo = true;
                        showMapVideo(true);

                        return true;
                    }
                    else
                    {
                        // Reached only when the server entry exists and is a VidZerver but has no
                        // IP.
                        showMessageBox("Not able to find the NVR, corresponding to the Camera");
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Starts playback only when a camera index of zero or more and a non-empty server IP are
        /// both set. Otherwise it marks video as not playing. Any exception goes to the log through
        /// showError(string, Exception) and is not shown to the user.
        /// </summary>
        public void showMapVideo(bool bShow)
        {
            try
            {
                if (siCamIndex > -1 && strCurrZerverIP != "")
                {                    
                    lbLiveVideo.Text = "Live Video: " + currCameraName;
                    vcLiveVideo.showVideo();
                }
                else
                {
                    IsPlayingVideo = false;
                }
            }
            catch (Exception e)
            {
                showError("showMapVideo(bool)", e);
            }
        }
        
        public void setProtocol(string psHTTP)
        {
            this.strPROTOCOL = psHTTP;
            strPROTOCOL = PelneMex.CommonLib.ProtocolPrefix;
        }

        /// <summary>
        /// Only true has an effect: it turns on OVMode and shows the command-button and logo
        /// panels. False leaves them as they are.
        /// </summary>
        public void showOVLogo(bool bShow)
        {
            if (bShow.Equals(true))
            {
                this.OVMode = true;
                this.panelCmdBtn.Visible = true;
                this.panelOVLogo.Visible = true;
            }
        }

        #region ===other methods====

        /// <summary>
        /// Removes the map and, depth-first, every map reachable through its links from htMapList,
        /// each child before its parent. For example, if A links to B and C, and B links to D, the
        /// removal order is D, B, C, A. A null argument returns false.
        /// </summary>
        public bool removeMapObject(MapInfo removeMap)
        {
            if (removeMap != null)
            {
                SortedList mpMapLinks = removeMap.getMapLinks();
                for (int i = 0; i < mpMapLinks.Count; i++)
                {
                    MapLinkInfo lMapLink = (MapLinkInfo)mpMapLinks.GetByIndex(i);
                    // Links with no target map ID are skipped.
                    if (lMapLink.getMapId() != null)
                    {
                        // An ID not in htMapList gives null here, and the recursive call then just
                        // returns false.
                        removeMapObject((MapInfo)htMapList[lMapLink.getMapId()]);
                    }
                }
                htMapList.Remove(removeMap.getMapIdentifier());
                return true;
            }
            return false;
        }

        /// <summary>
        /// Adds a tree node for each link whose target map is in htMapList, then recurses into that
        /// map. The nodes are added under treeViewMapList.TreeView_SelectedNode, not under
        /// pRootNode, so the caller must select pRootNode before calling. The selection is reset to
        /// pRootNode after each child.
        /// </summary>
        private bool createMapList(ZTreeNode pRootNode, MapInfo pobjMapInfo)
        {
            bool flag = false;
            SortedList mpMapLinks = pobjMapInfo.getMapLinks();
            for (int i = 0; i < mpMapLinks.Count; i++)
            {
                MapLinkInfo lMapLink = (MapLinkInfo)mpMapLinks.GetByIndex(i);
                string mapIdLink = lMapLink.getMapId();

                if (mapIdLink != null)
                {
                    // Links to maps that are not in htMapList get no node and no recursion.
                    if (htMapList.ContainsKey(mapIdLink) == true)
                    {
                        // The node text is the target map's caption, and both NodeKey and Tag hold
                        // its map ID, the key used in htMapList.
                        ZTreeNode lNode = new ZTreeNode(((MapInfo)htMapList[lMapLink.getMapId()]).getMapCaption());
                        lNode.NodeKey = lMapLink.getMapId();
                        lNode.Tag = lMapLink.getMapId();
                        //DCF-131
                        treeViewMapList.TreeView_SelectedNode.Nodes.Add(lNode);
                        // Moving the selection to the new node makes the recursive call attach
                        // grandchildren under it.
                        treeViewMapList.TreeView_SelectedNode = lNode;
                        bool isDevExist = createMapList(lNode, (MapInfo)htMapList[lMapLink.getMapId()]);
                        // call back to clean the tree
                        treeViewMapList.TreeView_SelectedNode = pRootNode;
                    }
                }
            }

            return flag;
        }

        #endregion ===other methods====

        #endregion ===global methods====
         
        #region ===browser methods====

        /// <summary>
        /// Get the server object by getting the camera id from camera combo
        /// </summary>
        /// <returns></returns>
        public ServerInfo getServerObj(string psCameraId)
        {
            // The key is the text before the first "-". An ID with no "-" uses the whole string.
            // The Hashtable indexer gives null for a missing key, so an unknown server returns
            // null instead of throwing.
            string[] lstrServerDetails = splitString(psCameraId, "-");

            if ((ServerInfo)htServerList[lstrServerDetails[0]] != null)
                return (ServerInfo)htServerList[lstrServerDetails[0]];
            else
                return null;
        }

        #endregion

        /// <summary>
        /// Returns the zero-based position of the first entry in alCameraIdList equal to sCameraId,
        /// or -1 if there is none.
        /// </summary>
        private int findCameraIndex(string sCameraId)
        {
            int iIndex = 0;
            foreach (string sId in alCameraIdList)
            {
                if (sId.Equals(sCameraId))
                {
                    return (iIndex);
                }
                iIndex++;
            }
            return (-1);
        }

        /// <summary>
        /// Picks a label's icon and size from the device type. PTZ cameras get the PTZ or alert PTZ
        /// image. Other cameras pick an image by direction code, with an alert variant. Door
        /// readers start with the disabled image, and setAccessDeviceImage replaces it when the
        /// reader is found. Any exception is logged under the "setCameraImage" tag.
        /// </summary>
        private void setDeviceImage(DeviceType pEnumDevice, int piDirection, string psPTZ, Label pLabel, bool pbAlert, string deviceId)
        {
            try
            {
                if (pEnumDevice.Equals(DeviceType.Camera))
                {
                    // psPTZ is compared as a string with PTZYES. setMapObject passes PTZYES or
                    // PTZNO through createLabel.
                    if (psPTZ.Equals(PTZYES))
                    {
                        if (pbAlert.Equals(true))
                        {
                            pLabel.Image = imgALERTPTZCAMERA;
                            // PTZ labels get 5 pixels of padding in each direction, while
                            // direction labels below take the exact image size.
                            pLabel.Width = imgALERTPTZCAMERA.Size.Width + 5;
                            pLabel.Height = imgALERTPTZCAMERA.Size.Height + 5;
                        }
                        else
                        {
                            pLabel.Image = imgPTZCAMERA;
                            pLabel.Width = imgPTZCAMERA.Size.Width + 5;
                            pLabel.Height = imgPTZCAMERA.Size.Height + 5;
                        }
                    }
                    else
                    {
                        // Codes 0 through 7 select the images named N, NE, E, SE, S, SW, W and NW,
                        // in that order. Any other value leaves the label's image and size
                        // unchanged.
                        switch (piDirection)
                        {
                            // -1 has no alert variant. setMapObject passes -1 for devices that no
                            // server lists.
                            case -1:
                                pLabel.Image = imgNO_CAMERA;
                                pLabel.Size = imgNO_CAMERA.Size;
                                break;
                            case 0:
                                if (pbAlert.Equals(false))
                                {
                                    pLabel.Image = imgN_CAMERA;
                                    pLabel.Size = imgN_CAMERA.Size;
                                }
                                else
                                {
                                    pLabel.Image = imgN_ALERTCAMERA;
                                    pLabel.Size = imgN_ALERTCAMERA.Size;
                                }
                                break;
                            case 1:
                                if (pbAlert.Equals(false))
                                {
                                    pLabel.Image = imgNE_CAMERA;
                                    pLabel.Size = imgNE_CAMERA.Size;
                                }
                                else
                                {
                                    pLabel.Image = imgNE_ALERTCAMERA;
                                    pLabel.Size = imgNE_ALERTCAMERA.Size;
                                }
                                break;
                            case 2:
                                if (pbAlert.Equals(false))
                                {
                                    pLabel.Image = imgE_CAMERA;
                                    pLabel.Size = imgE_CAMERA.Size;
                                }
                                else
                                {
                                    pLabel.Image = imgE_ALERTCAMERA;
                                    pLabel.Size = imgE_ALERTCAMERA.Size;
                                }
                                break;
                            case 3:
                                if (pbAlert.Equals(false))
                                {
                                    pLabel.Image = imgSE_CAMERA;
                                    pLabel.Size = imgSE_CAMERA.Size;
                                }
                                else
                                {
                                    pLabel.Image = imgSE_ALERTCAMERA;
                                    pLabel.Size = imgSE_ALERTCAMERA.Size;
                                }
                                break;
                            case 4:
                                if (pbAlert.Equals(false))
                                {
                                    pLabel.Image = imgS_CAMERA;
                                    pLabel.Size = imgS_CAMERA.Size;
                                }
                                else
                                {
                                    pLabel.Image = imgS_ALERTCAMERA;
                                    pLabel.Size = imgS_ALERTCAMERA.Size;
                                }
                                break;
                            case 5:
                                if (pbAlert.Equals(false))
                                {
                                    pLabel.Image = imgSW_CAMERA;
                                    pLabel.Size = imgSW_CAMERA.Size;
                                }
                                else
                                {
                                    pLabel.Image = imgSW_ALERTCAMERA;
                                    pLabel.Size = imgSW_ALERTCAMERA.Size;
                                }
                                break;
                            case 6:
                                if (pbAlert.Equals(false))
                                {
                                    pLabel.Image = imgW_CAMERA;
                                    pLabel.Size = imgW_CAMERA.Size;
                                }
                                else
                                {
                                    pLabel.Image = imgW_ALERTCAMERA;
                                    pLabel.Size = imgW_ALERTCAMERA.Size;
                                }
                                break;
                            case 7:
                                if (pbAlert.Equals(false))
                                {
                                    pLabel.Image = imgNW_CAMERA;
                                    pLabel.Size = imgNW_CAMERA.Size;
                                }
                                else
                                {
                                    pLabel.Image = imgNW_ALERTCAMERA;
                                    pLabel.Size = imgNW_ALERTCAMERA.Size;
                                }
                                break;
                        }
                    }
                }
                else if(pEnumDevice.Equals(DeviceType.DoorReader))
                {
                    // For example, "srv1-3" splits into "srv1" and "3". A missing or non-numeric
                    // second part makes Convert.ToInt16 or the index throw, which the catch below
                    // logs.
                    string[] tmpDeviceId = deviceId.Split(new string[] { "-" }, StringSplitOptions.RemoveEmptyEntries);
                    // The disabled image is set before the lookups, so a reader that cannot be
                    // found, or a failed lookup, leaves the label showing it.
                    pLabel.Image = img_DOORDISABLED;
                    pLabel.Size = img_DOORDISABLED.Size;

                    if (htServerList != null && htServerList.ContainsKey(tmpDeviceId[0]))
                    {
                        ServerInfo lServerInfo = (ServerInfo)htServerList[tmpDeviceId[0]];
                        Hashtable lDevices = lServerInfo.getDevices();
                        // The device table keys are boxed shorts, and a boxed int never equals a
                        // boxed short in a Hashtable. The index must therefore be converted to
                        // Int16 before ContainsKey.
                        short deviceIndex = Convert.ToInt16(tmpDeviceId[1]);

                        if (lDevices != null && lDevices.ContainsKey(deviceIndex) == true)
                        {
                            DoorReaderInfo lDeviceInfo = (DoorReaderInfo)lDevices[deviceIndex];
                            setAccessDeviceImage(pLabel, lDeviceInfo);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                showError("setCameraImage", e);
            }
        }

        /// <summary>
        /// The monitor items in both label context menus are enabled only in map reader mode.
        /// </summary>
        private void ctxtmnuLblNoDir_Popup(object sender, EventArgs e)
        {
            this.mnuMonitor2.Enabled = IsMapReader ? true : false;
        }

        private void mnuMonitor2_Click(object sender, EventArgs e)
        {
            OnMonitorCamera_Clicked();
        }

        private void ctxtmnuLabel_Popup(object sender, EventArgs e)
        {
            this.mnuMonitor.Enabled = IsMapReader ? true : false;
        }

        //***********
        // Common Utilities
        //***********

        private string[] splitString(string parentString, string delimStr)
        {
            // Each character of delimStr is its own separator, and empty pieces are kept. For
            // example, "srv1--3" split on "-" gives "srv1", "", and "3".
            string[] splitValues = null;
            char[] splitter = delimStr.ToCharArray();
            splitValues = parentString.Split(splitter);
            return splitValues;
        }

        public void showMessageBox(string sMessage)
        {
            MessageBox.Show(sMessage, CTRLNAME, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Returns Yes, No or Cancel. If no map path is set, the short name is null and the prompt
        /// reads "Save changes to ?".
        /// </summary>
        private DialogResult showSaveQueryBox()
        {
            return (MessageBox.Show("Save changes to " + getShortMapFileName() + "?", CTRLNAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning));
        }

        public DialogResult showQueryMessageBox(string sMessage)
        {
            return (MessageBox.Show(sMessage, CTRLNAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question));
        }

        public void showError(string sMessage)
        {
            MessageBox.Show(sMessage, CTRLNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// Unlike the overload above, this one shows nothing to the user. It writes the function
        /// name, message, source and stack trace, joined by "-", to the log.
        /// </summary>
        public void showError(string pstrFun, Exception pEx)
        {
            logError(pstrFun + "-" + pEx.Message + "-" + pEx.Source + "-" + pEx.StackTrace);
        }

        private void logError(string pstrLogMessage)
        {
            // Logs under ModuleName, with an empty second argument.
            CommonLib.logError(ModuleName, string.Empty, pstrLogMessage);
        }

        /// <summary>
        /// when map is selected in tree control, set of objects (cameras, map links) has to be displayed.
        /// </summary>
        /// <param name="pobjMapInfo"></param>
        public void setMapObject(MapInfo pobjMapInfo)
        {
            if (pobjMapInfo != null)
            {                
                //assign current map to public variable objMapInfo
                objMapInfo = new MapInfo();
                objMapInfo = pobjMapInfo;
                slLabelList = null;

                //set map image to image box                
                if (objMapInfo.getMap() != null)
                {
                    // A map that already has an image is shown directly. Without one, the user is
                    // asked to pick a file, and canceling leaves picMap.Image unchanged.
                    picMap.Image = objMapInfo.getMap();
                }
                else
                {
                    //get map image from local drive
                    if (openFileDialog1.ShowDialog() == DialogResult.OK)
                    {
                        Stream lstrmImageFile;
                        if ((lstrmImageFile = openFileDialog1.OpenFile()) != null)
                        {
                            // The image is loaded again from the file name. The opened stream only
                            // confirms the file could be opened and is closed afterwards. Storing
                            // the image with setMap means this map will not prompt again.
                            picMap.Image = Image.FromFile(openFileDialog1.FileName);
                            objMapInfo.setMap(picMap.Image);
                            lstrmImageFile.Close();
                        }
                    }
                }
                //load all camera and child map links to context of picturebox
                slAssignedDevices = objMapInfo.getDevices();
                slAssignedMapLinks = objMapInfo.getMapLinks();

                //MAP NAME -CHANGED
                txtMapName.Text = objMapInfo.getMapCaption();

                //Loading cameras and child map links
                if (slAssignedDevices != null)
                {
                    //assigning all cameras
                    for (int iCam = 0; iCam < slAssignedDevices.Count; iCam++)
                    {
                        // Each assigned device is searched for by DeviceId across every server's
                        // device table. A found device gets a type-specific label carrying the
                        // device as its Tag. A device not found gets a plain label with direction
                        // -1.
                        DeviceInfo pDeviceInfo = (DeviceInfo)slAssignedDevices.GetByIndex(iCam);                        

                        bool bCamFound = false;
                        // Non-null only for cameras, and used only in the camera branch below.
                        CameraInfo pobjCameraInfo =null;
                        if (pDeviceInfo.GetDeviceType().Equals(DeviceType.Camera))
                        {
                            pobjCameraInfo = (CameraInfo)pDeviceInfo;
                        }
                        //loops thru server names collection
                        if (htServerList != null)
                        {
                            foreach (string sServerName in htServerList.Keys)
                            {
                                ServerInfo pCurrServer = (ServerInfo)htServerList[sServerName];
                                Hashtable lhtDevices = pCurrServer.getDevices();

                                //loops thru camera collection
                                if (lhtDevices != null)
                                {
                                    foreach (short sCamKey in lhtDevices.Keys)
                                    {
                                        DeviceInfo lDeviceInfo = (DeviceInfo)lhtDevices[sCamKey];

                                        // The label is built from the map's own entry (pDeviceInfo
                                        // or pobjCameraInfo), not from the server's lDeviceInfo,
                                        // so the position and direction come from the map.
                                        if (pDeviceInfo.DeviceId.Equals(lDeviceInfo.DeviceId))
                                        {
                                            bCamFound = true;

                                            Label lblCamera = null;
                                            if (pDeviceInfo.GetDeviceType().Equals(DeviceType.Camera))
                                            {
                                                lblCamera = createLabel(DeviceType.Camera, pobjCameraInfo.getCameraId(), pobjCameraInfo.getDirection(), (pobjCameraInfo).getPTZ() ? PTZYES : PTZNO);
                                                lblCamera.Tag = pobjCameraInfo;
                                            }
                                            else
                                            {
                                                lblCamera = createLabel(pDeviceInfo.GetDeviceType(), pDeviceInfo.DeviceId, -1, PTZNO);
                                                lblCamera.Tag = pDeviceInfo;
                                            }

                                            //assign coords to control
                                            lblCamera.Location = new Point(pDeviceInfo.X, pDeviceInfo.Y);
                                            //set description
                                            lblCamera.AccessibleName = pDeviceInfo.DeviceName;
                                            lblCamera.AccessibleDescription = pDeviceInfo.DeviceId;

                                            //assign tooltip
                                            toolTipText.SetToolTip(lblCamera, pDeviceInfo.DeviceName);

                                            picMap.Controls.Add(lblCamera);
                                            // break leaves only the inner device loop. The outer
                                            // loop still scans the remaining servers.
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                        // Labels for unmatched devices get no Tag. Cameras among them show the
                        // no-direction icon because -1 and PTZNO are passed.
                        if (bCamFound.Equals(false))
                        {
                            Label lblCamera = createLabel(pDeviceInfo.GetDeviceType(), pDeviceInfo.DeviceId, -1, PTZNO);
                            //assign coords to control
                            lblCamera.Location = new Point(pDeviceInfo.X, pDeviceInfo.Y);
                            //set description
                            lblCamera.AccessibleName = pDeviceInfo.DeviceName;
                            lblCamera.AccessibleDescription = pDeviceInfo.DeviceId;

                            //assign tooltip
                            toolTipText.SetToolTip(lblCamera, pDeviceInfo.DeviceName);

                            picMap.Controls.Add(lblCamera);
                        }
                    }
                }

                //load cmbCameras 
                loadCmbCameras();

                //assigning all mapLink controls to picturebox control
                if (slAssignedMapLinks != null)
                {
                    // Each link becomes a PictureBox whose Tag is the link ID and whose tooltip is
                    // the link name, placed at the link's stored coordinates.
                    for (int iMapLink = 0; iMapLink < slAssignedMapLinks.Count; iMapLink++)
                    {
                        MapLinkInfo pMapInfo = (MapLinkInfo)slAssignedMapLinks.GetByIndex(iMapLink);
                        string sMapId = pMapInfo.getMapId();
                        
                        //create lblMapLink control
                        PictureBox lblMapLink = createMapLink();
                        lblMapLink.Tag = pMapInfo.getLinkId();
                        
                        //assigns linkname as tooltip
                        toolTipText.SetToolTip(lblMapLink, pMapInfo.getLinkName());

                        //set xy coords
                        lblMapLink.Location = new Point(pMapInfo.getX(), pMapInfo.getY());

                        //add to picturebox (map)
                        picMap.Controls.Add(lblMapLink);

                        // A link whose target map ID is not in htMapList is changed in the MapInfo
                        // itself: its map ID is set to null and its name to "Not Linked".
                        // createMapList and removeMapObject then skip it.
                        if (sMapId != null)
                        {
                            //checks mapid present in agency
                            if (htMapList.ContainsKey(sMapId) == false)
                            {
                                pMapInfo.setMapId(null);
                                pMapInfo.setLinkName("Not Linked");
                                toolTipText.SetToolTip(lblMapLink, pMapInfo.getLinkName());
                            }
                        }
                    }
                    ((TreeView)treeViewMapList.ZTreeView1).ExpandAll();
                }
            }
            else
            {
                // Shown when setMapObject receives a null map.
                showError("Selected map not present in the map collection");
            }
        }

        #region ==treeview mouse move==
        private void treeCamera_MouseHover(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Hover preview, active only in ZViewMode with hot-tracking enabled. It reacts only when
        /// the text under the cursor changes from prevNodeTxt, so moving within one node does not
        /// restart video. Leaving all nodes does not reset prevNodeTxt. For a camera on a VidZerver
        /// server, it places the spot window and starts that camera using local values; only
        /// CurrCodec is changed in shared state.
        /// </summary>
        private void treeCamera_MouseMove(object sender, MouseEventArgs e)
        {
            if (!ZViewMode || !bEnableHotTrackOnCameraTree) return;

            string lsServer = "", lsCameraName = "", lsCameraType, lsUserName = "", lsPassword = "", lsServerName;
            short liCamIndex;
            bool lbPTZ;
            bool lbMPCamera;
            bool lbIsRemote;
            int liFishEyeCam;

            //HOT TRACK
            ZTreeNode currNode = (ZTreeNode)(treeCamera.GetNodeAt(treeCamera.PointToClient(Cursor.Position)));
            if (currNode != null)
            {
                if (!prevNodeTxt.Equals(currNode.Text))
                {
                    System.Diagnostics.Debug.WriteLine("MouseHover = " + currNode.Text);
                    // Updated for every new node, including non-camera nodes, so hovering over a
                    // folder and coming back to a camera shows that camera again.
                    prevNodeTxt = currNode.Text;
                    if (currNode.Tag != null)
                    {
                        DeviceInfo pDeviceInfo = (DeviceInfo)currNode.Tag;
                        if (pDeviceInfo.GetDeviceType().Equals(DeviceType.Camera))
                        {
                            string lsCamId = pDeviceInfo.getDeviceId();
                            ServerInfo lobjServer = getServerObj(lsCamId);
                            if (lobjServer != null && lobjServer.getServerType().Equals(ServerType.VidZerver))
                            {
                                lsServer = lobjServer.getServerIP();
                                lsServerName = lobjServer.getServerName();
                                lbIsRemote = lobjServer.getIsRemote();

                                if (lsServer != null)
                                {
                                    Hashtable lhtCameras = lobjServer.getDevices();
                                    foreach (short lsCamKey in lhtCameras.Keys)
                                    {
                                        CameraInfo lobjCamInfo = ((CameraInfo)lhtCameras[lsCamKey]);
                                        if (lobjCamInfo.getCameraId().Equals(lsCamId))
                                        {
                                            liCamIndex = lobjCamInfo.getCameraIndex();

                                            lsCameraName = lobjCamInfo.getCameraName();
                                            lsCameraType = lobjCamInfo.CAMERA_COMPANY;
                                            lbPTZ = lobjCamInfo.getPTZ();
                                            lbMPCamera = lobjCamInfo.MEGAPIXEL_CAMERA;
                                            liFishEyeCam = lobjCamInfo.FISHEYE_CAMERA;
                                            setCurrentCodec(lobjCamInfo);

                                            lsUserName = lobjServer.getUsername();
                                            lsPassword = lobjServer.getPassword();

                                            // The window is positioned and shown before showCamera
                                            // starts the stream.
                                            showSpotWinOnScrAndBTF();
                                            //display live video

                                            SpotWindow.showCamera(lsServer, liCamIndex, lsCameraName, lsCameraType, lsServerName, lsUserName, lsPassword, lbIsRemote, lbPTZ, bUseIpp, lbMPCamera, liFishEyeCam);
                                            // Stops at the first matching camera.
                                            return;
                                        }
                                    }
                                }
                            }
                        }
                    }

                }
            }
        }

        /// <summary>
        /// Maps the camera's codec text to CurrCodec with a case-sensitive match: "mjpeg" gives
        /// MJPEG, "mpeg4" gives MPEG, and "acc" gives ACC. Null or any other text, including
        /// "MPEG4", falls back to MJPEG.
        /// </summary>
        private void setCurrentCodec(CameraInfo pobjCamera)
        {
            string codec = pobjCamera.getCodec();
            if (codec != null)
            {
                switch (codec)
                {
                    case "mjpeg":
                        this.CurrCodec = PelneMex.CommonLib.VideoCodec.MJPEG;
                        break;
                    case "mpeg4":
                        this.CurrCodec = PelneMex.CommonLib.VideoCodec.MPEG;
                        break;
                    case "acc":
                        this.CurrCodec = PelneMex.CommonLib.VideoCodec.ACC;
                        break;
                    default:
                        this.CurrCodec = PelneMex.CommonLib.VideoCodec.MJPEG;
                        break;
                }
            }
            else
            {
                this.CurrCodec = PelneMex.CommonLib.VideoCodec.MJPEG;
            }
        }

        /// <summary>
        /// Creates the spot window on first use and anchors it at the bottom-right corner of
        /// CurrLabel in screen coordinates. It moves the window left or up when it would pass the
        /// screen edge. For example, with ScreenWidth 1024, a window width of 320, and a 20-pixel
        /// label at screen x 900, x starts at 920; 920 + 320 &gt; 1024, so x becomes 580 and the
        /// window's right edge meets the label's left edge.
        /// </summary>
        private void showSpotWinOnScrAndBTF()
        {
            try
            {
                if (SpotWindow == null)
                {
                    createNewSpotWindow();
                }
                Point spotWinPos = picMap.PointToScreen(new Point(CurrLabel.Location.X + CurrLabel.Width, CurrLabel.Location.Y + CurrLabel.Height));
                if ((spotWinPos.X + mOrigSpotWindowsWidth) > ScreenWidth)
                {
                    spotWinPos.X = spotWinPos.X - mOrigSpotWindowsWidth - CurrLabel.Width;
                }
                if ((spotWinPos.Y + mOrigSpotWindowsHeight) > ScreenHeight)
                {
                    spotWinPos.Y = spotWinPos.Y - mOrigSpotWindowsHeight - CurrLabel.Height;
                }
                SpotWindow.SetDesktopBounds(spotWinPos.X, spotWinPos.Y, mOrigSpotWindowsWidth, mOrigSpotWindowsHeight);
                SpotWindow.Visible = true;
                SpotWindow.Show();
                SpotWindow.BringToFront();
                this.Refresh();
            }
            catch (Exception)
            {
                // A null CurrLabel or a failure while showing the window ends up here. Only the
                // cursor is reset.
                Cursor.Current = Cursors.Default;   //DCF-168
            }
        }
        #endregion ==treeview mouse move==

        /// <summary>
        /// Each click flips the ShowLivePanel property.
        /// </summary>
        private void btnShowHideToolboxPanel_Click(object sender, EventArgs e)
        {
            this.ShowLivePanel = !ShowLivePanel;
        }

        /// <summary>
        /// Replaces the drag cursor with the cursor file. When CAM_DRAG_CURSOR_FILE is empty or
        /// missing, it takes treeCamera.CURSOR_FILE and keeps it in CAM_DRAG_CURSOR_FILE for later
        /// events. A file that cannot be loaded falls back to the default cursor.
        /// </summary>
        private void cameraDrag_GiveFeedback(object sender, GiveFeedbackEventArgs e)
        {
            try
            {
                e.UseDefaultCursors = false;
                if (CAM_DRAG_CURSOR_FILE != "" && File.Exists(CAM_DRAG_CURSOR_FILE))
                {
                    Cursor.Current = new Cursor(CAM_DRAG_CURSOR_FILE);
                }
                else
                {
                    CAM_DRAG_CURSOR_FILE = treeCamera.CURSOR_FILE;
                    Cursor.Current = new Cursor(CAM_DRAG_CURSOR_FILE);
                }
            }
            catch (Exception)
            {
                Cursor.Current = Cursors.Default;   //DCF-168
            }
        }

        /// <summary>
        /// Sets the flag checked on double-click. A right click also selects the node under the
        /// pointer, so the context menu acts on that node.
        /// </summary>
        private void treeViewMapList_TreeView_MouseDown(object sender, MouseEventArgs e)
        {
            //set flag to double click validation
            btreeMapListClicked = true;

            if (e.Button == MouseButtons.Right)
            {
                Point pt = new Point(e.X, e.Y);
                TreeNode ldwnode = this.treeViewMapList.ZTreeView1.GetNodeAt(pt);
                if (ldwnode != null)
                {
                    this.treeViewMapList.ZTreeView1.SelectedNode = ldwnode;
                }
            }
        }

        /// <summary>
        /// Hides the tree's built-in context menu and adds Delete Map, Replace Map Image and Delete
        /// All Devices with their handlers. In map reader mode the three items are added first and
        /// then disabled through the same editContextMenu call.
        /// </summary>
        private void MapCreator_Load(object sender, EventArgs e)
        {
            this.treeViewMapList.setContextMenuVisible(false);
            ctxtmnuDeleteMap = new MenuItem();
            ctxtmnuDeleteMap.Text = "Delete Map";
            ctxtmnuDeleteMap.Click += new EventHandler(this.ctxtmnuDeleteMap_Click);
            treeViewMapList.editContextMenu(ctxtmnuDeleteMap, ZTreeViewSearch.ztvSearchCtrl.EOperation.Add);

            ctxtmnuReplaceMapImage = new MenuItem();
            ctxtmnuReplaceMapImage.Text = "Replace Map Image";
            ctxtmnuReplaceMapImage.Click += new EventHandler(this.ctxtmnuReplaceImage_Click);
            treeViewMapList.editContextMenu(ctxtmnuReplaceMapImage, ZTreeViewSearch.ztvSearchCtrl.EOperation.Add);

            ctxtmnuDeleteAllDevices = new MenuItem();
            ctxtmnuDeleteAllDevices.Text = "Delete All Devices";
            ctxtmnuDeleteAllDevices.Click += new EventHandler(this.ctxtmnuDeleteAllDevices_Click);
            treeViewMapList.editContextMenu(ctxtmnuDeleteAllDevices, ZTreeViewSearch.ztvSearchCtrl.EOperation.Add);

            if (IsMapReader)
            {
                treeViewMapList.editContextMenu(ctxtmnuDeleteMap, ZTreeViewSearch.ztvSearchCtrl.EOperation.Disable);
                treeViewMapList.editContextMenu(ctxtmnuReplaceMapImage, ZTreeViewSearch.ztvSearchCtrl.EOperation.Disable);
                treeViewMapList.editContextMenu(ctxtmnuDeleteAllDevices, ZTreeViewSearch.ztvSearchCtrl.EOperation.Disable);
            }
        }

        private void MapCreator_KeyDown(object sender, KeyEventArgs e)
        {
        }


        private void MapCreator_KeyUp(object sender, KeyEventArgs e)
        {
        }

        private void treeViewMapList_TreeView_DragDrop(object sender, DragEventArgs e)
        {
            // DragEventArgs gives screen coordinates, so the drop point is converted to client
            // coordinates before the node lookup.
            System.Drawing.Point pt = treeViewMapList.PointToClient(new Point(e.X, e.Y));
            TreeNode ldwnode = (TreeNode)this.treeViewMapList.ZTreeView1.GetNodeAt(pt);
            if (ldwnode != null)
            {
                treeViewMapList.TreeView_SelectedNode = ldwnode;
                ZTreeNode lobjNodedrag = (ZTreeNode)e.Data.GetData("ZTreeViewControl.ZTreeNode");
            }
        }

        /// <summary>
        /// Selects the dragged node. Outside reader mode only non-root nodes (Parent not null)
        /// start a move drag; reader mode shows ERR_READERMODE.
        /// </summary>
        private void treeViewMapList_TreeView_ItemDragged(object sender, ItemDragEventArgs e)
        {
            this.treeViewMapList.ZTreeView1.SelectedNode = (TreeNode)e.Item;
            if (IsMapReader.Equals(false))
            {
                if (this.treeViewMapList.TreeView_SelectedNode.Parent != null)
                    this.treeViewMapList.DoDragDrop(e.Item, DragDropEffects.Move);
            }
            else
                showMessageBox(ERR_READERMODE);
        }

        /// <summary>
        /// Grows vcLiveVideo in 4:3 steps while the panel is larger than the design size, and keeps
        /// it centred horizontally. At or below the design size in either dimension it returns to
        /// the design size. For example, with design 300×200, a 500×350 panel and no reader mode,
        /// spareWidth is 180 and spareHeight is 150. Since 180 is not less than 150, the unit is
        /// 150/3 = 50, so the video grows 200 wide and 150 high.
        /// </summary>
        private void panelToolBox_Resize(object sender, EventArgs e)
        {
            if (panelToolBox.Width > PanelVideoDESIGNX && panelToolBox.Height > PanelVideoDESIGNY)
            {
                int width1 = panelToolBox.Width;
                int height1 = panelToolBox.Height;

                int spareWidth = 0;
                int spareHeight = 0;
                int increaseWidthVideo = 0, increaseHeightVideo = 0;

                if (width1 > PanelVideoDESIGNX && height1 > PanelVideoDESIGNY)
                {
                    spareWidth = width1 - PanelVideoDESIGNX - 20;
                    if (IsMapReader)
                    {
                        // In reader mode the heights of lblMapLink and lblToolBox count as extra
                        // vertical space for the video.
                        spareHeight = height1 - PanelVideoDESIGNY + lblMapLink.Height + lblToolBox.Height;
                    }
                    else
                    {
                        spareHeight = height1 - PanelVideoDESIGNY;
                    }
                    // The smaller spare dimension limits growth. Dividing by 4 when width is
                    // smaller, or 3 when height is, keeps the later ×4 and ×3 within that space.
                    if (spareWidth < spareHeight)
                    {
                        increaseHeightVideo = spareWidth / 4;
                    }
                    else
                    {
                        increaseHeightVideo = spareHeight / 3;
                    }

                    increaseWidthVideo = increaseHeightVideo * 4;
                    increaseHeightVideo = increaseHeightVideo * 3;
                }

                vcLiveVideo.Width = LiveVideoDESIGNX + increaseWidthVideo;
                vcLiveVideo.Height = LiveVideoDESIGNY + increaseHeightVideo;
                vcLiveVideo.Left = (panelToolBox.Width - vcLiveVideo.Width) / 2;
            }
            else if (panelToolBox.Width <= PanelVideoDESIGNX || panelToolBox.Height <= PanelVideoDESIGNY)
            {
                vcLiveVideo.Width = LiveVideoDESIGNX;
                vcLiveVideo.Height = LiveVideoDESIGNY;
                vcLiveVideo.Left = (panelToolBox.Width - vcLiveVideo.Width) / 2;
            }
        }

        #region cameraId to cameraIndex
        /// <summary>
        /// Returns the number after the first "-", so "srv1-3" gives 3. An ID with no "-" throws
        /// IndexOutOfRangeException, and text that is not a number, or is out of short range, makes
        /// short.Parse throw.
        /// </summary>
        public short getCameraIndex(string psCamId)
        {
            string[] lCamDetails = splitString(psCamId, "-");
            return short.Parse(lCamDetails[1]);
        }
        #endregion

        /// <summary>
        /// Copies the caller's connection values into the shared fields and re-initialises
        /// vcLiveVideo, always as a megapixel, non-fisheye camera. Only init runs here;
        /// showMapVideo is what starts the display.
        /// </summary>
        public void setLiveVideoParams(string pstrIPAddress, short psiCamIndex, short psiFrameRate, string pstrCameraName, bool pbPTZ, string pstrUserName, string pstrPassword, string pstrProtocol, bool pbUseIpp)
        {
            strCurrZerverIP = pstrIPAddress;
            siCamIndex = psiCamIndex;
            currCameraName = pstrCameraName;
            siFrameRate = psiFrameRate;
            bPTZ = pbPTZ;
            strUserName = pstrUserName;
            strPassword = pstrPassword;
            strPROTOCOL = pstrProtocol;
            bUseIpp = pbUseIpp;

            bMegaPixelCamera = true;
            iFishEyeCam = 0;

            vcLiveVideo.init(0, CommonLib.ProtocolPrefix, strUserName, strPassword, strCurrZerverIP, siCamIndex.ToString(), CURRCAMERANAME, currCameraBrand, "", "", siFrameRate, "", bPTZ, bUseIpp, bMegaPixelCamera, iFishEyeCam, null, CurrCodec, CommonLib.PlayerMode.Live);
        }
    }
}
