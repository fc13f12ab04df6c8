/*
 * Builds and drives the map editor's side panels: the device tree, the map list tree and their
 * context menus. generateTreeView fills the device tree from a server table, grouped either under
 * recorder and access-controller roots or under site names, and keeps a copy in htServerList.
 * setMapInfo reads that copy after loading a map file: it checks the file's version header, backs
 * up and converts old files, deserializes the map collection and offers to sync renamed cameras.
 * It then rebuilds the map list and shows the main map. The menu handlers work on CurrLabel,
 * slAssignedDevices and the selected tree node, and they raise OnAccessControlCommand for door
 * actions.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Data;
using LorlaTra.Map;
using LorlaTra.CamData;
using LorlaTra;
using ZTreeViewControl;
using ZTreeViewSearch;
using DrareRa;

namespace CreateMapActivex
{
    public partial class MapCreator : UserControl
    {
        #region UI Events
        public void generateTreeView(Hashtable htServers, bool pbListByZerver)
        {
            try
            {
                // The tree is cleared before the empty check, so an empty server table leaves an
                // empty tree rather than the old contents.
                treeCamera.Nodes.Clear();
                if (htServers.Equals(null) || htServers.Count <= 0)
                    return;
                // Keeps a copy of the table; setMapInfo, setServerCtxtMenu and the
                // associate-cameras dialog read this copy.
                htServerList = new Hashtable(htServers);

                Hashtable htDeviceList;
                ZTreeNode ztnSrc = null;
                ZTreeNode ztnAc = null;
                // In by-server mode, two fixed roots are created once, and each server is later
                // hung under one of them by its type.
                if (pbListByZerver)
                {
                    ztnSrc = new ZTreeNode("Network Video Recorders", 5, 5);

                    ztnSrc.NodeKey = "NVR";
                    treeCamera.Nodes.Add(ztnSrc);

                    ztnAc = new ZTreeNode("Access Controllers", 4, 4);
                    ztnAc.NodeKey = "Access Control";
                    treeCamera.Nodes.Add(ztnAc);
                }

                foreach (string sIpAdd in htServers.Keys)
                {
                    ServerInfo objSvrInfo = (ServerInfo)htServers[sIpAdd];
                    
                    if (pbListByZerver)
                    {
                        labelSvrCamera.Text = "NVRs and Devices";
                        ZTreeNode ztnSvrName = null;
                        if (objSvrInfo.getServerType().Equals(ServerType.AccessControl))
                        {
                            ztnSvrName = new ZTreeNode(objSvrInfo.getServerName(),6, 6);
                            ztnSvrName.NodeKey = sIpAdd;
                            ztnAc.Nodes.Add(ztnSvrName);
                        }
                        else
                        {
                            ztnSvrName = new ZTreeNode(objSvrInfo.getServerName(), 5, 5);
                            ztnSvrName.NodeKey = sIpAdd;
                            ztnSrc.Nodes.Add(ztnSvrName);
                        }
                        // The server node becomes the selected node, so the device inserts below
                        // go under it through treeCamera.SelectedNode.
                        treeCamera.SelectedNode = ztnSvrName;

                        htDeviceList = objSvrInfo.getDevices();
                        if (htDeviceList != null)
                        {
                            foreach (Object objDeviceId in htDeviceList.Keys)
                            {                               
                                // Device keys are boxed shorts. The cast fails for any other key
                                // type, and indexing with the short finds the same entry because
                                // boxed shorts compare by value.
                                short DispIndex = (short)objDeviceId;
                                DeviceInfo objDeviceInfo = (DeviceInfo)htDeviceList[DispIndex];

                                ZTreeNode ztnDevice = null;
                                if (objDeviceInfo.GetDeviceType().Equals(DeviceType.Camera))
                                {
                                    CameraInfo objCameraInfo = (CameraInfo)htDeviceList[DispIndex];

                                    // A camera with a non-empty UNIQUE_ID shows it in parentheses
                                    // after its name, so cameras with the same name can be told
                                    // apart.
                                    if (objCameraInfo.UNIQUE_ID != null && objCameraInfo.UNIQUE_ID != "")
                                        ztnDevice = new ZTreeNode(objCameraInfo.getCameraName() + " (" + objCameraInfo.UNIQUE_ID + ")",1, 1);
                                    else
                                        ztnDevice = new ZTreeNode(objCameraInfo.getCameraName(), 1, 1);

                                    ztnDevice.NodeKey = objCameraInfo.getCameraId();
                                    ztnDevice.NodeValue = objCameraInfo.DISPINDEX;
                                    ztnDevice.Tag = objCameraInfo;
                                }
                                else
                                {
                                    DoorReaderInfo objDoorReaderInfo = (DoorReaderInfo)htDeviceList[DispIndex];

                                    ztnDevice = new ZTreeNode(((DeviceInfo)objDoorReaderInfo).DeviceName, 3, 3);
                                    ztnDevice.NodeKey = ((DeviceInfo)objDoorReaderInfo).DeviceId;
                                    ztnDevice.NodeValue = objDoorReaderInfo.doorReaderIndex;
                                    ztnDevice.Tag = objDoorReaderInfo;
                                }
                             
                                // Non-zero entries are kept sorted by NodeValue, which is
                                // DISPINDEX or doorReaderIndex. Each one goes in before the first
                                // child with a larger value. For example, with children valued 1,
                                // 3 and 5, a new value 4 is inserted at index 2. NodeValue must
                                // hold a short, or the cast throws.
                                if (DispIndex != 0)
                                {
                                    bool tnInserted = false;
                                    for (int i = 0; i < treeCamera.SelectedNode.Nodes.Count; i++)
                                    {
                                        ZTreeNode rtreeDispIndex = (ZTreeNode)treeCamera.SelectedNode.Nodes[i];
                                        if ((short)ztnDevice.NodeValue < (short)rtreeDispIndex.NodeValue)
                                        {
                                            treeCamera.SelectedNode.Nodes.Insert(i, ztnDevice);
                                            tnInserted = true;
                                            break;
                                        }
                                    }
                                    // No larger sibling was found, so the device is appended at
                                    // the end.
                                    if (tnInserted.Equals(false))
                                        treeCamera.SelectedNode.Nodes.Insert(treeCamera.SelectedNode.Nodes.Count, ztnDevice);
                                }
                                else
                                    treeCamera.SelectedNode.Nodes.Insert(DispIndex, ztnDevice);
                            }
                        }
                    }
                    else
                    {
                        labelSvrCamera.Text = "Sites and Devices";
                        htDeviceList = objSvrInfo.getDevices();

                        if (htDeviceList != null)
                        {
                            foreach (Object objDeviceId in htDeviceList.Keys)
                            {
                                short DispIndex = (short)objDeviceId;
                                DeviceInfo objDeviceInfo = (DeviceInfo)htDeviceList[DispIndex];

                                // Door readers are moved into one shared "Door Readers" site by
                                // overwriting SITE_NAME on the DeviceInfo itself, so the change
                                // stays on the object after the tree is built.
                                if (objDeviceInfo.GetDeviceType().Equals(DeviceType.DoorReader))
                                {
                                    objDeviceInfo.SITE_NAME = "Door Readers"; 
                                }
                               
                                // A site node is made only the first time its name is seen.
                                // Devices from different servers that share a site name end up
                                // under the same node.
                                ZTreeNode ztnSite = (ZTreeNode)treeCamera.Find(objDeviceInfo.SITE_NAME);
                                if (ztnSite == null)
                                {
                                    ztnSite = new ZTreeNode(objDeviceInfo.SITE_NAME, 2, 2);
                                    ztnSite.NodeKey = objDeviceInfo.SITE_NAME;
                                    treeCamera.Nodes.Add(ztnSite);
                                }
                                
                                treeCamera.SelectedNode = ztnSite;

                                ZTreeNode ztnDevice = null;
                                if (objDeviceInfo.GetDeviceType().Equals(DeviceType.Camera))
                                {
                                    ztnDevice = new ZTreeNode(objDeviceInfo.DeviceName, 1, 1);
                                    ztnDevice.NodeValue = ((CameraInfo)objDeviceInfo).DISPINDEX;
                                }
                                else
                                {
                                    ztnDevice = new ZTreeNode(objDeviceInfo.DeviceName, 3, 3);
                                    ztnDevice.NodeValue = ((DoorReaderInfo)objDeviceInfo).doorReaderIndex;
                                }

                                ztnDevice.NodeKey = objDeviceInfo.DeviceId;
                                ztnDevice.Tag = objDeviceInfo;
                                // In site mode, devices are appended in hashtable enumeration
                                // order, with no sorting by index.
                                treeCamera.SelectedNode.Nodes.Add(ztnDevice);
                            }
                        }
                    }
                    // The whole tree is expanded after each server, so the tree ends fully
                    // expanded once the last server is done.
                    treeCamera.ExpandAll();
                }
            }
            catch (Exception ex)
            {
                showError("generateTreeView", ex);
            }
        }

        /// <summary>
        /// Loads sMapFileName into objMapColInfo and htMapList, then shows the main map. A failed
        /// deserialize leaves bMapLoaded false and leaves the map panel empty. Errors elsewhere are
        /// reported through showError.
        /// </summary>
        public void setMapInfo()
        {
            bool bIsAnOldMap = false;
            Stream sMapFile = null;
            Byte[] bMapVersion;
            string[] sVersion;
            string sCVRVersion;
            try
            {

                //Check whether it is an old map file
                sMapFile = File.Open(sMapFileName, FileMode.Open, FileAccess.Read);
                // The file starts with a fixed 100-byte ASCII header. Its third colon-separated
                // field is compared with the library version.
                bMapVersion = new Byte[100];
                sMapFile.Read(bMapVersion, 0, bMapVersion.Length);
                sCVRVersion = Encoding.ASCII.GetString(bMapVersion);

                sVersion = objSupport.splitString(sCVRVersion, ":");
                // A map counts as old when the header has fewer than three fields, or when the
                // library version does not start with the third field. For example, library
                // version "5.2.1" accepts a field of "5.2" but rejects "5.3".
                if (sVersion.Length <= 2 || !objSupport.getLibraryVersion().StartsWith(sVersion[2]))
                {
                    string sFileVersion = sVersion.Length > 2 ? sVersion[2] : "";
                    logError("Converting " + sMapFileName + "(" + sFileVersion + "): Not Compatible with current version " + objSupport.getLibraryVersion());
                    bIsAnOldMap = true;
                }
                // The read-only handle is closed here so that the copy and the read-write open
                // below can get the file.
                sMapFile.Close();

                if (bIsAnOldMap)
                {
                    if (Directory.Exists(AppStartupPath + "/CopyOfOldMaps").Equals(false))
                    {
                        Directory.CreateDirectory(AppStartupPath + "/CopyOfOldMaps");
                    }
                    // An unconverted copy is kept under CopyOfOldMaps before conversion rewrites
                    // the file in place. An earlier copy with the same short name is overwritten.
                    File.Copy(sMapFileName, AppStartupPath + "/CopyOfOldMaps/" + getShortMapFileName(), true);
                    
                    sMapFile = File.Open(sMapFileName, FileMode.Open, FileAccess.ReadWrite);
                    convertMapInfo(sMapFile);                    
                    sMapFile.Close();
                }

                // The file is reopened after any conversion, so the data deserialized below is
                // always in the current format.
                sMapFile = File.Open(sMapFileName, FileMode.Open, FileAccess.Read);

                // Map state and the map panel are reset before deserializing, so a failed load
                // does not leave the previous map's objects in place.
                objMapColInfo = new MapCollectionInfo();
                htMapList = new Hashtable();
                objMapInfo = null;
                picMap.Controls.Clear();

                // MapFileBinder is set as the formatter's Binder, so it is consulted when the
                // serialized types are resolved.
                var binFormat = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter() { Binder = new MapFileBinder() };

                try
                {
                    // The header is read again only to move the stream past it. The serialized
                    // MapCollectionInfo begins right after those 100 bytes.
                    bMapVersion = new Byte[100];
                    sMapFile.Read(bMapVersion, 0, bMapVersion.Length);
                    
                    objMapColInfo = (MapCollectionInfo)binFormat.Deserialize(sMapFile);
                    htMapList = objMapColInfo.getMapList();
                    bMapLoaded = true;
                }
                catch (Exception ex)
                {
                    bMapLoaded = false;
                    sMapFile.Close();
                    showError("Not a Valid Map File(" + FILEXTN + ")");
                    showError("setMapInfo", ex);
                    return;
                }

                generateMapListTree();
                // Every camera on a non-access-control server is matched against its copies on all
                // maps. A copy whose name differs from the live server name prompts the user.
                bool bStillLooping = false;
                if (htServerList != null)
                {
                    foreach (string ipAdd in htServerList.Keys)
                    {
                        ServerInfo stServerInfo = (ServerInfo)htServerList[ipAdd];
                        if (stServerInfo.getServerType() != ServerType.AccessControl)
                        {
                            Hashtable htDevList = stServerInfo.getDevices();
                            if (htDevList != null)
                            {
                                foreach (short cameraId in htDevList.Keys)
                                {
                                    // Every device on a non-access-control server is cast to
                                    // CameraInfo, so those servers are expected to list only
                                    // cameras.
                                    CameraInfo objCameraInfo = (CameraInfo)htDevList[cameraId];
                                    ArrayList objSmlCamList = getSimilarCameras(objCameraInfo.getCameraId());
                                    // The flag resets for each camera, so the user is asked once
                                    // per camera. After a Yes, the rest of that camera's copies
                                    // are renamed without asking. After a No, the next differing
                                    // copy asks again.
                                    bStillLooping = false;
                                    if (objSmlCamList != null)
                                    {
                                        foreach (CameraInfo objSmlCam in objSmlCamList)
                                        {
                                            if (objSmlCam.getCameraName() != objCameraInfo.getCameraName())
                                            {
                                                if (bStillLooping.Equals(true))
                                                {
                                                    objSmlCam.setCameraName(objCameraInfo.getCameraName());
                                                    continue;
                                                }
                                                DialogResult drCamNameChange = showQueryMessageBox("Name of Camera \"" + objSmlCam.getCameraName() + "\" has been changed to \"" + objCameraInfo.getCameraName() + "\", Do you want to update it?");

                                                if (drCamNameChange.Equals(DialogResult.Yes))
                                                {
                                                    bStillLooping = true;
                                                    objSmlCam.setCameraName(objCameraInfo.getCameraName());
                                                    // A map reader leaves bSave as it was, so accepting
                                                    // renames only marks the map dirty in edit mode.
                                                    bSave = IsMapReader ? bSave : true;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // The main map is looked up by the collection's main map id and displayed once the
                // camera names have been reconciled.
                MapInfo objMainMapInfo = (MapInfo)htMapList[objMapColInfo.getMainMapId()];
                picMap.Controls.Clear();
                setMapObject(objMainMapInfo);

                sMapFile.Close();

                this.Refresh();
            }
            catch (Exception ex)
            {
                showError("setMapInfo", ex);
            }
        }

        /// <summary>
        /// Collects the device entry stored under sCameraId from every map in htMapList that holds
        /// that camera. The list is empty, never null, when no map holds it. htMapList must be set
        /// before this is called.
        /// </summary>
        private ArrayList getSimilarCameras(string sCameraId)
        {
            ArrayList objCameraList = new ArrayList();
            foreach (string key in htMapList.Keys)
            {
                MapInfo objMapInfo = (MapInfo)htMapList[key];
                if (objMapInfo.isCameraPresent(sCameraId))
                {
                    SortedList objDevices = objMapInfo.getDevices();
                    objCameraList.Add(objDevices[sCameraId]);
                }
            }
            return objCameraList;
        }

        /// <summary>
        /// Rebuilds the map list tree from the main map: it adds a root node whose key and tag are
        /// the map identifier, selects it, and hands it to createMapList. Nothing is added when
        /// htMapList is null or has no main map entry, though the tree is still cleared in the
        /// second case.
        /// </summary>
        public void generateMapListTree()
        {
            if (htMapList != null)
            {
                MapInfo objMapInfo = (MapInfo)htMapList[objMapColInfo.getMainMapId()];
                treeViewMapList.ZTreeView1.Nodes.Clear();
                if (objMapInfo != null)
                {
                    ZTreeNode ztnMap = new ZTreeNode(objMapInfo.getMapCaption());
                    ztnMap.NodeKey	 = objMapInfo.getMapIdentifier();
                    ztnMap.Tag = objMapInfo.getMapIdentifier();                    
                    treeViewMapList.getTreeViewNodes().Add(ztnMap);
                    treeViewMapList.TreeView_SelectedNode = ztnMap;
                    createMapList(ztnMap, objMapInfo);
                }
            }
        }

        #endregion

        #region Menu Handling
        private void txtMapName_Leave(object sender, EventArgs e)
        {
            bool bMapLinkUpdated = false;
            if (objMapInfo != null)
            {
                // An empty name is ignored, so the caption and the links keep their old text.
                if (txtMapName.Text != "")
                {
                    objMapInfo.setMapCaption(txtMapName.Text);
                    // The list node is found by map identifier, matching the NodeKey that
                    // generateMapListTree set.
                    ZTreeNode rTreeMap = (ZTreeNode)treeViewMapList.ZTreeView1.Find(objMapInfo.getMapIdentifier());
                    rTreeMap.Text = txtMapName.Text;

                    // Only the first map link found across all maps that points to the edited map
                    // is renamed. Both loops stop as soon as one link is updated, in hashtable and
                    // sorted-list enumeration order.
                    foreach (string sMapId in htMapList.Keys)
                    {
                        MapInfo objMapInfo1 = (MapInfo)htMapList[sMapId];
                        SortedList slMapLinks = objMapInfo1.getMapLinks();
                        foreach (string sMapLinkName in slMapLinks.Keys)
                        {
                            if (((MapLinkInfo)slMapLinks[sMapLinkName]).getMapId() == objMapInfo.getMapIdentifier())
                            {
                                ((MapLinkInfo)slMapLinks[sMapLinkName]).setLinkName(txtMapName.Text);
                                bMapLinkUpdated = true;
                                break;
                            }
                        }
                        if (bMapLinkUpdated.Equals(true))
                        {
                            break;
                        }
                    }
                }
            }
       
        }

        private void mnuRefresh_Click(object sender, EventArgs e)
        {
            treeViewMapList.ZTreeView1.Nodes.Clear();
            generateMapListTree();
        }

        private void mnuLockPosition_Click(object sender, EventArgs e)
        {
            // The new lock state is the opposite of the menu's current check mark. It is stored on
            // the DeviceInfo held in slAssignedDevices under the current label's
            // AccessibleDescription.
            bLabelLock = !mnuLockPosition.Checked;
            ((DeviceInfo)slAssignedDevices[CurrLabel.AccessibleDescription.ToString()]).LockPosition = bLabelLock;
            mnuLockPosition.Checked = bLabelLock;
        }

        private void mnuLockPosition2_Click(object sender, EventArgs e)
        {
            // Same toggle as mnuLockPosition_Click, driven by the second context menu's item.
            bLabelLock = !mnuLockPosition2.Checked;
            ((DeviceInfo)slAssignedDevices[CurrLabel.AccessibleDescription.ToString()]).LockPosition = bLabelLock;
            mnuLockPosition2.Checked = bLabelLock;
        }

        private void loadLstvwDirection()
        {
            // The eight directions are listed clockwise in 45-degree steps from north, each using
            // image index two above its position.
            lstvwDirection.Items.Add("NORTH", 2);
            lstvwDirection.Items.Add("NORTH EAST", 3);
            lstvwDirection.Items.Add("EAST", 4);
            lstvwDirection.Items.Add("SOUTH EAST", 5);
            lstvwDirection.Items.Add("SOUTH", 6);
            lstvwDirection.Items.Add("SOUTH WEST", 7);
            lstvwDirection.Items.Add("WEST", 8);
            lstvwDirection.Items.Add("NORTH WEST", 9);
        }

        /// <summary>
        /// Fills cmbCameras and alCameraIdList in step: index i of the combo shows a label's
        /// AccessibleName, and index i of the list holds its AccessibleDescription. The direction
        /// and camera handlers rely on this pairing to turn a combo index back into a key for
        /// slLabelList.
        /// </summary>
        private void loadCmbCameras()
        {
            try
            {
                alCameraIdList = new ArrayList();
                cmbCameras.Items.Clear();

                if (slLabelList != null)
                {
                    for (int i = 0; i < slLabelList.Count; i++)
                    {
                        cmbCameras.Items.Add(((Label)slLabelList.GetByIndex(i)).AccessibleName);
                        alCameraIdList.Add(((Label)slLabelList.GetByIndex(i)).AccessibleDescription);
                    }
                    if (cmbCameras.Items.Count > 0)
                    {
                        // Selects the first label whenever any exist, so the combo never starts
                        // blank after loading.
                        cmbCameras.SelectedIndex = 0;
                    }
                }
            }
            catch (Exception ex)
            {
                showError("loadCmbCameras", ex);
            }
        }

        private void cmbDirection_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cmbCameras.SelectedIndex >= 0)
            {
                // The combo index is mapped to a key through alCameraIdList, and the label's
                // AccessibleDescription then keys the assigned camera.
                string addDescription =((Label)slLabelList[alCameraIdList[cmbCameras.SelectedIndex]]).AccessibleDescription;

                ((CameraInfo)slAssignedDevices[addDescription]).setDirection(cmbDirection.SelectedIndex);
                // The combo's index is used directly as the 0 to 7 direction value. The new image
                // is drawn on CurrLabel.
                setDeviceImage(DeviceType.Camera, cmbDirection.SelectedIndex, PTZNO, CurrLabel, false, addDescription);
            }
        }

        private void cmbCameras_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Mono raises this with -1 when Delete removes the selected entry (Windows raises nothing then).
            if (cmbCameras.SelectedIndex < 0) return;
            // CurrLabel follows the combo selection, so the rotate, lock and direction handlers
            // act on the camera chosen here.
            CurrLabel = (Label)slLabelList[alCameraIdList[cmbCameras.SelectedIndex]];
            if (CurrLabel != null)
            {
                CurrLabel.Focus();
                if (CurrLabel.Tag != null)
                {
                    // The device tree's selection is synced to the node whose key matches the
                    // label's device id.
                    treeCamera.SelectedNode = (TreeNode)treeCamera.Find(CurrLabel.AccessibleDescription);
                    DeviceInfo deviceInfo = (DeviceInfo)CurrLabel.Tag;
                    if (deviceInfo.GetDeviceType().Equals(DeviceType.Camera))
                    {
                        // Only fixed cameras can have their direction edited, and the combo shows
                        // the stored direction. PTZ cameras disable it. Door readers leave the
                        // combo's enabled state unchanged.
                        if (((CameraInfo)deviceInfo).getPTZ().Equals(false))
                        {
                            cmbDirection.Enabled = true;
                            cmbDirection.SelectedIndex = ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).getDirection();
                        }
                        else if (((CameraInfo)deviceInfo).getPTZ())
                        {

                            cmbDirection.Enabled = false;
                        }

                    }
                }
                else
                {
                    //Camera is not assigned
                    cmbDirection.Enabled = false;
                }
            }
            else
            {
                cmbDirection.Enabled = false;
            }
        }

        /// <summary>
        /// Directions run from 0 to 7 in 45-degree steps, so this adds one step and wraps. For
        /// example, direction 7 becomes (7 + 1) % 8 = 0.
        /// </summary>
        private void mnuRotate45_Click(object sender, EventArgs e)
        {
            bSave = true;
            int intDirection = ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).getDirection();
            ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).setDirection((intDirection + 1) % 8);
            // The image is redrawn from the same computed value that was stored, and the combo is
            // then synced from the stored direction.
            setDeviceImage(DeviceType.Camera, (intDirection + 1) % 8, PTZNO, CurrLabel, false, null);
            cmbDirection.SelectedIndex = ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).getDirection();
        }


        /// <summary>
        /// Adds two 45-degree steps with wrap-around. For example, direction 7 becomes (7 + 2) % 8
        /// = 1.
        /// </summary>
        private void mnuRotate90_Click(object sender, EventArgs e)
        {
            bSave = true;
            int intDirection = ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).getDirection();
            ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).setDirection((intDirection + 2) % 8);
            setDeviceImage(DeviceType.Camera, (intDirection + 2) % 8, PTZNO, CurrLabel, false, null);
            cmbDirection.SelectedIndex = ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).getDirection();
        }


        /// <summary>
        /// Adds four steps, which is a half turn. For example, direction 6 becomes (6 + 4) % 8 = 2.
        /// </summary>
        private void mnuRotate180_Click(object sender, EventArgs e)
        {
            bSave = true;
            int intDirection = ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).getDirection();
            ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).setDirection((intDirection + 4) % 8);
            setDeviceImage(DeviceType.Camera, (intDirection + 4) % 8, PTZNO, CurrLabel, false, null);
            cmbDirection.SelectedIndex = ((CameraInfo)slAssignedDevices[CurrLabel.AccessibleDescription]).getDirection();
        }

        private void mnuMove_Click(object sender, EventArgs e)
        {

        }
        #endregion

        private void treeViewMapList_Click(object sender, EventArgs e)
        {
            btreeMapListClicked = true;
        }

        private void cmbCameras_Click(object sender, EventArgs e)
        {

        }

        private void btnStop_Click(object sender, EventArgs e)
        {
            // IsPlayingVideo is cleared before the player stops, then the caption goes back to
            // LIVEVIDEO.
            IsPlayingVideo = false;
            stopMapLiveVideo();
        }

        public void stopMapLiveVideo()
        {
            vcLiveVideo.stopVideo(false);
            lbLiveVideo.Text = LIVEVIDEO;
        }

        private void mnuLiveVideo_Click(object sender, EventArgs e)
        {
            // The label-based video is tried first. The selected tree node is used only when
            // showDeviceVideo returns false. The playback buttons are enabled either way.
            if (showDeviceVideo().Equals(false))
            {
                OnTreeLiveVideo_Clicked(treeCamera.SelectedNode);
            }
            btnPlay.Enabled = true;
            btnStop.Enabled = true;
            btnLarge.Enabled = true;
        }

        /// <summary>
        /// Shared handler for every door command. An untagged tree node, such as a server node, is
        /// treated as a whole controller: a DoorReaderInfo is built with that node's key as
        /// ControllerIP and index -1, and it is checked against all of the controller's devices. A
        /// tagged node is checked as a single reader.
        /// </summary>
        private void mnuItemAccessControlDeviceClick(Object sender, EventArgs e, Enum_Access_Control_Cmds access_cmd)
        {
            bool bErrFlag = false;
            string sToolTipMsg = null;
            DoorReaderInfo doorReaderInfo = null;

            if ((treeCamera != null) && (treeCamera.SelectedNode != null))
            {
                if (treeCamera.SelectedNode.Tag == null)
                {
                    ZTreeNode ztnSve = treeCamera.SelectedNode as ZTreeNode;
                    if (ztnSve != null)
                    {
                        doorReaderInfo = new DoorReaderInfo();
                        doorReaderInfo.ControllerIP = ztnSve.NodeKey;
                        doorReaderInfo.doorReaderIndex = (short)(-1);
                        bErrFlag = isAccessActionRedundantForAllDevices(access_cmd, doorReaderInfo, ref sToolTipMsg);
                    }
                } else {
                    doorReaderInfo = (DoorReaderInfo)treeCamera.SelectedNode.Tag;
                    bErrFlag = isAccessActionRedundant(access_cmd, doorReaderInfo, ref sToolTipMsg);
                }
            }

            // When nothing is selected, the flag stays false, so the event is still raised with a
            // null reader. It is raised only if there are subscribers.
            if (bErrFlag.Equals(false))
            {
                AccessControlCommandEventArgs args = new AccessControlCommandEventArgs(access_cmd, doorReaderInfo);
                if (OnAccessControlCommand != null) OnAccessControlCommand(sender, args);
            }
            else
            {
                // A redundant command is dropped. The reason is shown only when the check supplied
                // a message.
                if (sToolTipMsg != null)
                {
                    showMessageBox(sToolTipMsg);
                }
            }
        }

        private void mnuItmOpenDoor_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.OPEN_DOOR);
        }

        private void mnuItmOpenDoorSteady_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.OPEN_DOOR_STEADY);
        }

        private void mnuItmCloseDoor_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.CLOSE_DOOR);
        }

        /// <summary>
        /// This handler and mnuItmResetDoor_Click both send RESET_DOOR, one for each menu that
        /// carries a reset item.
        /// </summary>
        private void mnuItemResetDoor_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.RESET_DOOR);
        }

        private void mnuItmResetDoor_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.RESET_DOOR);
        }

        private void mnuItmAssocCams_Click(object sender, EventArgs e)
        {
            DoorReaderInfo doorReaderInfo = null;

            if ((treeCamera != null)
                && (treeCamera.SelectedNode != null))
            {
                // Only tagged nodes reach the dialog, and their Tag must be a DoorReaderInfo or
                // the cast throws. The dialog is modal and gets the full server table.
                if (treeCamera.SelectedNode.Tag != null)
                {
                    doorReaderInfo = (DoorReaderInfo)treeCamera.SelectedNode.Tag;
                    frmAssociateCam assocCamFormInstance = new frmAssociateCam(htServerList, doorReaderInfo, LocalMgr, this);
                    assocCamFormInstance.ShowDialog();
                }
            }
        }

        private void mnuItmOpenAllDoors_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.OPEN_ALL_DOORS);
        }

        private void mnuItmOpenAllDoorsSteady_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.OPEN_ALL_DOORS_STEADY);
        }

        private void mnuItmCloseAllDoors_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.CLOSE_ALL_DOORS);
        }

        private void mnuItmResetAllDoors_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.RESET_ALL_DOORS);
        }

        private void mnuItmRefreshConn_Click(object sender, EventArgs e)
        {
            mnuItemAccessControlDeviceClick(sender, e, Enum_Access_Control_Cmds.REFRESH_CONNECTION);
        }


        private void treeCamera_MouseUp(object sender, MouseEventArgs e)
        {
            // A right click first selects the node under the cursor, so the menu handlers read the
            // clicked node through treeCamera.SelectedNode.
            if (e.Button == MouseButtons.Right)
            {
                Point p = new Point(e.X, e.Y);
                TreeNode n = treeCamera.GetNodeAt(p);

                if (n != null)
                {
                    treeCamera.SelectedNode = n;
                    if (n.Tag != null)
                    {
                        DeviceInfo objDevice = (DeviceInfo)n.Tag;
                        setDeviceCtxtMenu(objDevice.GetDeviceType());
                        // In edit mode a door reader gets no device menu, although the menu items
                        // are still set up for it.
                        if(IsMapReader.Equals(false) && objDevice.GetDeviceType().Equals(DeviceType.DoorReader))
                            return;
                        ctxtmnuCameraTree.Show(treeCamera, p);
                    }
                    else
                    {
                        // Untagged nodes, such as servers, roots and sites, go to the server menu
                        // logic, which shows a menu only for known servers.
                        setServerCtxtMenu(treeCamera.SelectedNode, p);
                    }
                }
            }
        }

        /// <summary>
        /// The server's device kind is judged by whichever device the hashtable enumerator yields
        /// first. Root and site nodes, whose keys are not in htServerList, get no menu, and neither
        /// do servers with no devices.
        /// </summary>
        private void setServerCtxtMenu(TreeNode node, Point pos)
        {
            ZTreeNode ztreeNode = node as ZTreeNode;
            if (ztreeNode != null)
            {
                string serverIpAddr = ztreeNode.NodeKey;
                if ((htServerList != null)
                    && (htServerList.ContainsKey(serverIpAddr)))
                {
                    Hashtable htDevices = ((ServerInfo)htServerList[serverIpAddr]).getDevices();
                    if ((htDevices != null)
                        && (htDevices.Count > 0))
                    {
                        IDictionaryEnumerator enHtDevEntry = htDevices.GetEnumerator();
                        enHtDevEntry.MoveNext();
                        DictionaryEntry deEntry = (DictionaryEntry)enHtDevEntry.Current;
                        DeviceInfo firstDeviceInfo = (DeviceInfo)deEntry.Value;

                        setCtxtMenuServerTree(firstDeviceInfo.GetDeviceType(), pos);
                    }
                }
            }
        }

        private void setCtxtMenuServerTree(DeviceType pDevice, Point pos)
        {
            // The server-level door menu appears only for door-reader servers, and only in map
            // reader mode.
            if ((pDevice.Equals(DeviceType.DoorReader))
                && (IsMapReader))
            {
                ctxtmnuServerTree.Show(treeCamera, pos);
            }
        }

        /// <summary>
        /// Cameras show only live video. Any other type shows the single-door actions and camera
        /// association.
        /// </summary>
        private void setDeviceCtxtMenu(DeviceType pDevice)
        {
            if (pDevice.Equals(DeviceType.Camera))
            {
                mnuItmOpenDoor.Visible = false;
                mnuItmOpenDoorSteady.Visible = false;
                mnuItmCloseDoor.Visible = false;
                mnuItmResetDoor.Visible = false;
                mnuItmAssocCams.Visible = false;

                mnuLiveVideo.Visible = true;
            }
            else
            {
                mnuItmOpenDoor.Visible = true;
                mnuItmOpenDoorSteady.Visible = true;
                mnuItmCloseDoor.Visible = true;
                mnuItmResetDoor.Visible = true;
                mnuItmAssocCams.Visible = true;

                mnuLiveVideo.Visible = false;
            }
        }

        /// <summary>
        /// Sets up the context menu for device labels on the map. Door readers get door actions
        /// only in reader mode, and lock and delete only in edit mode. Types other than camera and
        /// door reader change only the separator.
        /// </summary>
        private void setDeviceLblCtxtMenu(DeviceType pDevice)
        {
            if (pDevice.Equals(DeviceType.Camera))
            {
                setAccessControlUIElementsVisibility(false);
                mnuMonitor2.Visible = true;
            }            
            else if(pDevice.Equals(DeviceType.DoorReader))
            {
                mnuMonitor2.Visible = false;
                if (IsMapReader)
                {
                    mnuLockPosition2.Visible = false;
                    mnuDelete2.Visible = false;
                    setAccessControlUIElementsVisibility(true);
                }
                else
                {
                    mnuLockPosition2.Visible = true;
                    mnuDelete2.Visible = true;
                    setAccessControlUIElementsVisibility(false);
                }
            }
            ctxtmnuLblNoDirSep1.Visible = false;
        }

        private void setDefaultDeviceLblCtxtMenu()
        {
            setAccessControlUIElementsVisibility(false);
            mnuMonitor2.Visible = false;
            ctxtmnuLblNoDirSep1.Visible = false;
        }

        private void setAccessControlUIElementsVisibility(bool visibleFlag)
        {
            mnuItemOpen_Door.Visible = visibleFlag;
            mnuItemOpen_Door_Steady.Visible = visibleFlag;
            mnuItemClose_Door.Visible = visibleFlag;
            mnuItemReset_Door.Visible = visibleFlag;
            mnuItemAssoc_Cams.Visible = visibleFlag;
        }

        private void btnPlay_Click(object sender, EventArgs e)
        {
            playLiveVideo();
        }
    }
}
