/*
 * Lets the user choose one primary camera and up to five secondary cameras for a door reader from
 * a checkbox tree of camera-source servers, then saves or deletes that association through the
 * local manager. On load the secondary controls are hidden, the tree is built, and any stored
 * association for the reader replaces the working one, which re-shows the controls if it has a
 * primary camera. assocInfo is the shared working state. htSecondaryCams mirrors the DeviceIds in
 * assocInfo.lSecondaryCams so that cameras already present are skipped when adding. Removal from
 * the list box maps rows back to lSecondaryCams by position, so every edit redraws the list from
 * that list.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Collections;
using Mivibex.Lib;
using DrareRa;
using LorlaTra.CamData;
using AlertToolsCommon;
using LorlaTra;
using ZButton;
using ZTreeViewControl;
using ZTreeViewSearch;

namespace CreateMapActivex
{
    public partial class frmAssociateCam : Form
    {
        /// <summary>
        /// Caption used by both static message-box helpers.
        /// </summary>
        private static string APPLNAME="Camera-door reader association"; 
        /// <summary>
        /// Limit enforced by checkNumSecondaryCamsToAdd, both for a single selection and for the
        /// running total.
        /// </summary>
        private static readonly int MAX_SECONDARY_CAMS = 5 ;

        /// <summary>
        /// Values are cast to ServerInfo; getCameraNameFromServer looks entries up by a camera's
        /// ControllerIP.
        /// </summary>
        private Hashtable htServerList;
        private Mivibex.Lib.LocalManager mLocalMgr;
        /// <summary>
        /// Working association: targetDevice is the door reader, srcDevice the primary camera,
        /// lSecondaryCams the secondary list.
        /// </summary>
        private CameraDoorReaderAssocInfo assocInfo;
        /// <summary>
        /// Keys are secondary-camera DeviceIds and values are null; only key presence is used.
        /// </summary>
        private Hashtable htSecondaryCams;
        /// <summary>
        /// Set only by addCamerasFromDb, true when the stored association had a primary camera;
        /// btnDone_Click deletes only when this is true.
        /// </summary>
        private Boolean mAssocExistsInDb ;
        private MapCreator parentCtrl;

        /// <summary>
        /// setTheme must run after parentCtrl is assigned because it reads the parent's theme and
        /// panel. The association starts with no primary and no secondary cameras.
        /// </summary>
        public frmAssociateCam(Hashtable serverList, DoorReaderInfo doorReaderInfo, LocalManager localMgr, MapCreator parent)
        {
            this.InitializeComponent();
            this.htServerList = serverList;
            this.mLocalMgr = localMgr;
            this.assocInfo = new CameraDoorReaderAssocInfo(null, null, doorReaderInfo);
            this.htSecondaryCams = new Hashtable();
            this.Text = "Associate Cameras with " + doorReaderInfo.DeviceName;
            this.parentCtrl = parent;
            setTheme();
        }

        #region Methods
        private void frmAssociateCam_Load(object sender, EventArgs e)
        {
            // Starts with the secondary section hidden; addCamerasFromDb shows it again through
            // displayPrimaryCamInfo when a stored primary exists.
            enableButtons(false);
            populateTreeView();
            addCamerasFromDb();
        }

        #region  ShowMessages
        /// <summary>
        /// Only Yes returns true; No and Cancel both return false.
        /// </summary>
        public static bool showDecisionBox(string message)
        {
            DialogResult result = MessageBox.Show(message, APPLNAME,
                MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
            if (result.Equals(DialogResult.Yes))
                return true;
            else
                return false;
        }

        public static void showInfoMessageBox(string message)
        {
            MessageBox.Show(message, APPLNAME,
                MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
        #endregion

        #region Themeing

        /// <summary>
        /// Button colors change for every theme. The form's own colors change only for the three
        /// listed themes, and BrushedMetal borrows the parent panel's image without touching
        /// BackColor.
        /// </summary>
        public  void setTheme()
        {
            ZButtonHelper.changeButtonColor(this, parentCtrl.enumTheme);
            switch (parentCtrl.enumTheme)
            {
                case ZButton.ZButton.ThemeColor.None:
                    this.BackgroundImage=null;
                    this.BackColor = AlertToolsCommon.ConstVal.NONEBKCOLOR;
                    this.ForeColor=AlertToolsCommon.ConstVal.NONEFORECOLOR;
                    break;
                case ZButton.ZButton.ThemeColor.Charcoal:
                    this.BackgroundImage = null;
                    this.BackColor = AlertToolsCommon.ConstVal.CHARCOALBKCOLOR;
                    this.ForeColor = AlertToolsCommon.ConstVal.CHARCOALFORECOLOR;
                    break;
                case ZButton.ZButton.ThemeColor.BrushedMetal:
                    this.BackgroundImage = parentCtrl.panel1.BackgroundImage;
                    this.ForeColor = AlertToolsCommon.ConstVal.BRUSHMETALFORECOLOR;
                    break;
            }
        }
        #endregion 

        #region TreeView
        private void populateTreeView()
        {
            // Checkboxes must be on, because every add action reads the checked state of the
            // leaves.
            TreeviewCam.ZTreeView1.CheckBoxes = true;
            TreeviewCam.ZTreeView1.Nodes.Clear();
            addServersToTreeView();
        }

        private void addServersToTreeView()
        {
            // Each VidZerver server becomes a root node tagged with its ServerInfo, and servers of
            // any other type are skipped.
            foreach (DictionaryEntry de in this.htServerList)
            {
                ServerInfo serverInfo = (ServerInfo)de.Value;

                //only camera source servers are listed
                if (serverInfo.getServerType().Equals(ServerType.VidZerver))
                {
                    ZTreeNode tnServer = new ZTreeNode(serverInfo.getServerName());
                    tnServer.Tag = serverInfo;
                    TreeviewCam.ZTreeView1.Nodes.Add(tnServer);
                    addCamerasToTreeView(tnServer);
                }
            }
        }

        /// <summary>
        /// Camera nodes become leaves tagged with CameraInfo, which are the only nodes
        /// getAllCheckedCams can return.
        /// </summary>
        private void addCamerasToTreeView(ZTreeNode tnServer)
        {
            ServerInfo serverInfo = (ServerInfo)tnServer.Tag;
            Hashtable htCameras = serverInfo.getDevices();
            foreach (DictionaryEntry de in htCameras)
            {
                CameraInfo cameraInfo = (CameraInfo)de.Value;

                ZTreeNode tnCamera = new ZTreeNode(cameraInfo.DeviceName);
                tnCamera.Tag = cameraInfo;

                tnServer.Nodes.Add(tnCamera);
            }
        }

        /// <summary>
        /// Nodes with children are searched through and never tested themselves, so checking a
        /// server node selects nothing unless its camera leaves are checked. A checked leaf whose
        /// Tag is not a CameraInfo, such as a server with no cameras, is dropped by the as-cast.
        /// </summary>
        private void getAllCheckedCams(TreeNodeCollection tnColl, List<CameraInfo> lCamInfo)
        {
            foreach (ZTreeNode tn in tnColl)
            {
                if (tn.Nodes.Count > 0)
                {
                    getAllCheckedCams(tn.Nodes, lCamInfo);
                }
                else
                {
                    if (tn.Checked.Equals(true))
                    {
                        CameraInfo camInfo = tn.Tag as CameraInfo;
                        if (camInfo != null)
                        {
                            lCamInfo.Add(camInfo);
                        }
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// True only when both the primary camera and the door reader have a non-empty DeviceId.
        /// </summary>
        private Boolean isDeviceAssocInfoValid()
        {
            Boolean bDeviceAssocValid = false;

            if (assocInfo != null)
            {
                if (isDeviceValid(assocInfo.srcDevice).Equals(true) &&
                    isDeviceValid(assocInfo.targetDevice).Equals(true))
                {
                    bDeviceAssocValid = true;
                }
            }

            return bDeviceAssocValid;
        }

        private Boolean isDeviceValid(DeviceInfo devInfo)
        {
            if (devInfo != null && string.IsNullOrEmpty(devInfo.DeviceId).Equals(false))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        private void addCamerasFromDb()
        {
            // The lookup key is the door reader's DeviceId. When a stored association is found, it
            // replaces the one built in the constructor.
            CameraDoorReaderAssocInfo camReaderAssocInfo =
                mLocalMgr.getDeviceAssocInfo(assocInfo.targetDevice.DeviceId) as CameraDoorReaderAssocInfo;

            if(camReaderAssocInfo!=null)
            {
                this.assocInfo = camReaderAssocInfo;
                if (assocInfo.srcDevice != null)
                {
                    this.mAssocExistsInDb = true;
                    displayPrimaryCamInfo();
                }
                else
                {
                    this.mAssocExistsInDb = false;
                }

                // Secondary cameras are loaded even without a primary, although the controls that
                // show them stay hidden in that case.
                if(this.assocInfo.lSecondaryCams!=null && this.assocInfo.lSecondaryCams.Count>0)
                {
                    addSecondaryCamsToHashtable(true);
                    displaySecondaryCamInfo();
                }
            }
        }

        private void displayPrimaryCamInfo()
        {
            // srcDevice is cast to CameraInfo. The secondary section is shown only when a display
            // string could be built.
            string strPrimaryCam = getCamInfoDisplayStr((CameraInfo)assocInfo.srcDevice);
            if (string.IsNullOrEmpty(strPrimaryCam).Equals(false))
            {
                txtBoxPrimaryCam.Text = strPrimaryCam;
                enableButtons(true);
            }
            else
            {
                enableButtons(false);
            }
        }

        private void displaySecondaryCamInfo()
        {
            lstBoxSecondaryCams.Items.Clear();
            // Rows are appended in list order, and any camera with no display string is skipped,
            // which would shift later rows against their list indices.
            foreach (CameraInfo sCamInfo in this.assocInfo.lSecondaryCams)
            {
                string strSecondaryCam = getCamInfoDisplayStr(sCamInfo);
                if (string.IsNullOrEmpty(strSecondaryCam).Equals(false))
                {
                    lstBoxSecondaryCams.Items.Add(strSecondaryCam, true);
                }
            }

            // Items are added checked and then all unchecked, so the list always starts with
            // nothing marked for removal.
            for (int i = 0; i < lstBoxSecondaryCams.Items.Count; i++)
            {
                lstBoxSecondaryCams.SetItemChecked(i, false);
            }
        }

        /// <summary>
        /// Builds "ControllerIP-name". The name comes from DeviceName when set; otherwise from the
        /// server's device table, with the result cached into DeviceName; and failing that, from
        /// the camera index as text. For example, controller X and a camera named Lobby give
        /// "X-Lobby".
        /// </summary>
        private string getCamInfoDisplayStr(CameraInfo camInfo)
        {
            string strCamInfoStr=null ;
            string strCamName = "";

            if (string.IsNullOrEmpty(camInfo.DeviceName).Equals(true))
            {
                strCamName = getCameraNameFromServer(camInfo);
                if (string.IsNullOrEmpty(strCamName).Equals(true))
                {
                    strCamName = camInfo.getCameraIndex().ToString();
                }
                else
                {
                    camInfo.DeviceName = strCamName;
                }
            }
            else
            {
                strCamName = camInfo.DeviceName;
            }

            if (string.IsNullOrEmpty(strCamName).Equals(false))
            {
                strCamInfoStr = camInfo.ControllerIP + "-" + strCamName;
            }

            return strCamInfoStr;
        }

        /// <summary>
        /// Fills ControllerIP and the camera index from DeviceId first. It returns null when the IP
        /// is empty, the index is -1, the server is unknown, or the server has no device under that
        /// index.
        /// </summary>
        private string getCameraNameFromServer(CameraInfo camInfo)
        {
            string strCamName = null;

            parseDeviceId(camInfo);

            if (string.IsNullOrEmpty(camInfo.ControllerIP).Equals(false) &&
                camInfo.getCameraIndex() != -1)
            {

                if (htServerList.ContainsKey(camInfo.ControllerIP))
                {
                    Hashtable htCamerasInSever =
                        ((ServerInfo)htServerList[camInfo.ControllerIP]).getDevices();

                    if (htCamerasInSever.ContainsKey(camInfo.getCameraIndex()))
                    {
                        strCamName =
                            ((DeviceInfo)htCamerasInSever[camInfo.getCameraIndex()]).DeviceName;
                    }
                }
            }

            return strCamName;
        }

        /// <summary>
        /// Splits DeviceId on "-" and drops empty parts. With at least two parts, the first becomes
        /// ControllerIP and the second is parsed by Convert.ToInt16, so "X-3" gives index 3 and any
        /// further parts are ignored. A DeviceId with one part leaves both fields unchanged, and a
        /// second part that is not a number makes Convert throw.
        /// </summary>
        private void parseDeviceId(CameraInfo camInfo)
        {
            if (string.IsNullOrEmpty(camInfo.DeviceId).Equals(false))
            {
                string[] sDevIdSplit =
                    camInfo.DeviceId.Split(new string[] { "-" }, StringSplitOptions.RemoveEmptyEntries);

                if (sDevIdSplit.Length > 1)
                {
                    camInfo.ControllerIP = sDevIdSplit[0].Trim();

                    if (string.IsNullOrEmpty(sDevIdSplit[1].Trim()).Equals(false))
                    {
                        camInfo.setCameraIndex(Convert.ToInt16(sDevIdSplit[1].Trim()));
                    }
                    else
                    {
                        // Reached only when the second part is whitespace. An index of -1 makes
                        // getCameraNameFromServer skip the server lookup.
                        camInfo.setCameraIndex(-1);
                    }
                }
            }
        }

        /// <summary>
        /// Removes only the first entry whose DeviceId matches the primary camera, along with its
        /// hashtable key. It is used both on the stored list when the primary changes and on a
        /// fresh tree selection before adding.
        /// </summary>
        private void removePrimaryCamFromSecondaryCamList(List<CameraInfo> lCamInfo)
        {
            if (assocInfo != null && assocInfo.srcDevice != null &&
                string.IsNullOrEmpty(assocInfo.srcDevice.DeviceId).Equals(false))
            {
                for (int i = 0; i < lCamInfo.Count; i++)
                {
                    if (lCamInfo[i].DeviceId.Equals(assocInfo.srcDevice.DeviceId))
                    {
                        lCamInfo.RemoveAt(i);
                        if (htSecondaryCams != null && htSecondaryCams.ContainsKey(assocInfo.srcDevice.DeviceId))
                        {
                            htSecondaryCams.Remove(assocInfo.srcDevice.DeviceId);
                        }
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Keeps lSecondaryCams[i] for each retained row index i, which assumes row i of the list
        /// box shows lSecondaryCams[i]. An index past the end is reported in a message box, and the
        /// list is left unchanged.
        /// </summary>
        private void removeSecondaryCamsFromObjAssoc(List<int> lIndexOfRetainedCams)
        {
            try
            {
                List<CameraInfo> lCamInfo = new List<CameraInfo>();
                foreach (int iIndex in lIndexOfRetainedCams)
                {
                    lCamInfo.Add(this.assocInfo.lSecondaryCams[iIndex]);
                }

                this.assocInfo.lSecondaryCams = lCamInfo;
                addSecondaryCamsToHashtable(true);
            }
            catch (ArgumentOutOfRangeException argEx)
            {
                MessageBox.Show("SecondaryCamRemoval: Listbox and AssocInfo not properly synced: " +
                    argEx.Message);
            }
        }

        /// <summary>
        /// Hashtable.Add throws on a duplicate key, so clearing first lets the table be rebuilt
        /// from the list; every caller passes true.
        /// </summary>
        private void addSecondaryCamsToHashtable(Boolean clearHashTable)
        {
            if (clearHashTable.Equals(true))
            {
                htSecondaryCams.Clear();
            }

            foreach (CameraInfo camInfo in this.assocInfo.lSecondaryCams)
            {
                htSecondaryCams.Add(camInfo.DeviceId, null);
            }
        }

        /// <summary>
        /// Limits are checked on the raw tree selection, before the primary camera and already
        /// listed cameras are filtered out. With 3 cameras listed and 3 selected, 6 exceeds 5 and
        /// the message says only 2 more can be added. Returns false when the association is
        /// null.
        /// </summary>
        private Boolean checkNumSecondaryCamsToAdd(List<CameraInfo> lCamInfo)
        {
            if (lCamInfo.Count == 0)
            {
                showInfoMessageBox("No cameras selected for addition. Please select cameras to add.");
                return false;
            }
            else if (lCamInfo.Count > MAX_SECONDARY_CAMS)
            {
                showInfoMessageBox("Cannot add more than " + MAX_SECONDARY_CAMS + " secondary cameras");
                return false;
            }
            else if ((this.assocInfo != null && this.assocInfo.lSecondaryCams != null) &&
                ((lCamInfo.Count + this.assocInfo.lSecondaryCams.Count) > MAX_SECONDARY_CAMS))
            {
                showInfoMessageBox("Sorry! You can add only " +
                    ((MAX_SECONDARY_CAMS - this.assocInfo.lSecondaryCams.Count)) +
                    " more secondary cameras. You have selected " + lCamInfo.Count + ".");
                return false;
            }
            else if (this.assocInfo != null)
            {
                return true;
            }
            // Reached only when assocInfo is null.
            return false;
        }

        /// <summary>
        /// Enables and shows, or disables and hides, the secondary section together; the
        /// primary-camera controls are never affected.
        /// </summary>
        private void enableButtons(Boolean enable)
        {
            addSecondaryCams.Enabled = enable;
            removeSecondaryCams.Enabled = enable;
            lstBoxSecondaryCams.Enabled = enable;

            addSecondaryCams.Visible = enable;
            removeSecondaryCams.Visible = enable;
            lstBoxSecondaryCams.Visible = enable;
            lblSecondaryCams.Visible = enable;
        }
        #endregion

        #region EventHandlers
        private void addPrimaryCam_Click(object sender, EventArgs e)
        {

            List<CameraInfo> lPrimaryCamInfo = new List<CameraInfo>();
            // Exactly one checked camera is needed. It replaces any previous primary, and if it
            // was already a secondary camera it is moved out of that list and the list is redrawn.
            getAllCheckedCams(TreeviewCam.ZTreeView1.Nodes, lPrimaryCamInfo);
            if (lPrimaryCamInfo.Count == 1)
            {
                if (this.assocInfo != null)
                {
                    this.assocInfo.srcDevice = lPrimaryCamInfo[0];
                    displayPrimaryCamInfo();
                    if (this.assocInfo.lSecondaryCams != null && this.assocInfo.lSecondaryCams.Count > 0)
                    {
                        removePrimaryCamFromSecondaryCamList(this.assocInfo.lSecondaryCams);
                        displaySecondaryCamInfo();
                    }
                }
            }
            else if (lPrimaryCamInfo.Count > 1)
            {
                showInfoMessageBox("Cannot add multiple primary cameras! Please select only one camera");
            }
            else if(lPrimaryCamInfo.Count==0)
            {
                showInfoMessageBox("No cameras selected! Please select a camera");
            }
        }

        /// <summary>
        /// Clears only the primary camera; the secondary list stays in assocInfo but is hidden.
        /// Pressing Done afterwards deletes the stored association if one had a primary camera.
        /// </summary>
        private void removePrimaryCam_Click(object sender, EventArgs e)
        {
            txtBoxPrimaryCam.Text = "";

            this.assocInfo.srcDevice = null;
            enableButtons(false);
        }

        private void addSecondaryCams_Click(object sender, EventArgs e)
        {
            List<CameraInfo> lSecondaryCamInfo = new List<CameraInfo>();
            // The selection is limit-checked first, then cleared of the primary camera. After that
            // it is either adopted whole when no list exists yet, or added one camera at a time,
            // skipping DeviceIds already in htSecondaryCams.
            getAllCheckedCams(TreeviewCam.ZTreeView1.Nodes, lSecondaryCamInfo);

            if (this.assocInfo != null && checkNumSecondaryCamsToAdd(lSecondaryCamInfo).Equals(true))
            {
                removePrimaryCamFromSecondaryCamList(lSecondaryCamInfo);

                if (this.assocInfo.lSecondaryCams == null)
                {
                    this.assocInfo.lSecondaryCams = lSecondaryCamInfo;
                    addSecondaryCamsToHashtable(true);
                    displaySecondaryCamInfo();
                }
                else
                {
                    foreach (CameraInfo camInfo in lSecondaryCamInfo)
                    {
                        if (htSecondaryCams.ContainsKey(camInfo.DeviceId).Equals(false))
                        {
                            this.assocInfo.lSecondaryCams.Add(camInfo);
                            htSecondaryCams.Add(camInfo.DeviceId, null);
                            // The list is redrawn after each camera that is actually added.
                            displaySecondaryCamInfo();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Checked rows mark the cameras to remove. When all rows are checked, the list box, the
        /// list and the hashtable are all cleared. Otherwise the unchecked rows and their indices
        /// are collected, the list box is refilled with those rows, and the list and hashtable are
        /// rebuilt from the indices.
        /// </summary>
        private void removeSecondaryCams_Click(object sender, EventArgs e)
        {
            if (lstBoxSecondaryCams.CheckedItems.Count > 0)
            {
                if (lstBoxSecondaryCams.CheckedItems.Count.Equals(lstBoxSecondaryCams.Items.Count))
                {
                    lstBoxSecondaryCams.Items.Clear();
                    this.assocInfo.lSecondaryCams.Clear();
                    htSecondaryCams.Clear();
                }
                else
                {
                    List<object> lCamInfoToDisplay = new List<object>();
                    List<int> lindexOfRetainedCams = new List<int>();
                    for (int i = 0; i < lstBoxSecondaryCams.Items.Count; i++)
                    {
                        if (lstBoxSecondaryCams.GetItemChecked(i).Equals(false))
                        {
                            lCamInfoToDisplay.Add(lstBoxSecondaryCams.Items[i]);
                            lindexOfRetainedCams.Add(i);
                        }
                    }
                    lstBoxSecondaryCams.Items.Clear();
                    foreach (object obj in lCamInfoToDisplay)
                    {
                        lstBoxSecondaryCams.Items.Add(obj);
                    }
                    removeSecondaryCamsFromObjAssoc(lindexOfRetainedCams);
                }
            }
            else
            {
                showInfoMessageBox("No cameras selected for removal");
            }
        }
        private void btnDone_Click(object sender, EventArgs e)
        {
            // Inserts when both the camera and the reader have ids. When only the primary is
            // missing, it deletes only if the stored association had a primary. Secondary cameras
            // chosen without a primary are not written, and the form closes in every case.
            if (isDeviceAssocInfoValid())
            {
                mLocalMgr.insertDeviceAssoc(assocInfo);
            }
            else
            {
                if (this.assocInfo != null && isDeviceValid(assocInfo.targetDevice).Equals(true) &&
                    isDeviceValid(assocInfo.srcDevice).Equals(false))
                {
                    if (this.mAssocExistsInDb)
                    {
                        mLocalMgr.deleteDeviceAssoc(assocInfo);
                    }
                }
            }
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Closes without calling the local manager, so nothing is inserted or deleted.
            Close();
        }
        #endregion
    }
}
