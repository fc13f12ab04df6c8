/*
 * Implements the map editor and reader user control. It holds the constants, default image paths,
 * map data, state flags and child controls that the rest of the partial class works with. The
 * constructor builds the designer controls and then, inside one guarded block, colours the live
 * video control, takes the tree icons from an image list, makes the tree cursor path absolute,
 * picks a single-camera layout and records where the map picture ends on screen. Dispose closes
 * the spot window first, and only on an explicit dispose does it release that window and the
 * designer component container before handing off to the base class.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using System.Collections.Generic;
using PelneMex;
using DrareRa;
using Mivibex.Lib;
using LorlaTra;
using ZTreeViewSearch;
using ZTreeViewControl;

namespace CreateMapActivex
{
    /// <summary>
    /// This is the main class that displayed the Create MAP ActiveX.
    /// </summary>
    public partial class MapCreator : System.Windows.Forms.UserControl
    {
        #region Control contants
        private const string CTRLNAME = "Map Control";
        private const string LIVEVIDEO = "Live Video";
        /// <summary>
        /// This variable is used in the middle the directions imgs.
        /// </summary>
        private const int NORTH = 0, NORTHEAST = 1, EAST = 2, SOUTHEAST = 3, SOUTH = 4, SOUTHWEST = 5, WEST = 6, NORTHWEST = 7, NODIRECTION = -1, PTZ = 8;
        /// <summary>
        /// Each alert constant is its plain counterpart plus 9. For example ALERT_EAST is EAST 2 +
        /// 9 = 11 and ALERT_PTZ is PTZ 8 + 9 = 17. Together with NOCAMERA at 18 this gives one
        /// unbroken range from 0 to 18, and NODIRECTION at -1 sits outside it.
        /// </summary>
        private const int ALERT_NORTH = 9, ALERT_NORTHEAST = 10, ALERT_EAST = 11, ALERT_SOUTHEAST = 12, ALERT_SOUTH = 13, ALERT_SOUTHWEST = 14, ALERT_WEST = 15, ALERT_NORTHWEST = 16, ALERT_PTZ = 17;
        private const int NOCAMERA = 18;

        /// <summary>
        /// These string names run in the same order as the integer direction constants above: a
        /// no-camera and a custom entry, then eight base directions, eight alert directions and the
        /// two PTZ forms.
        /// </summary>
        private const string XmlNo_Cam = "NO_CAMERA";
        private const string XmlCustom = "custom";

        private const string XmlN_Cam = "N_CAMERA";
        private const string XmlNE_Cam = "NE_CAMERA";
        private const string XmlE_Cam = "E_CAMERA";
        private const string XmlSE_Cam = "SE_CAMERA";
        private const string XmlS_Cam = "S_CAMERA";
        private const string XmlSW_Cam = "SW_CAMERA";
        private const string XmlW_Cam = "W_CAMERA";
        private const string XmlNW_Cam = "NW_CAMERA";

        private const string XmlN_AlertCam = "N_ALERTCAMERA";
        private const string XmlNE_AlertCam = "NE_ALERTCAMERA";
        private const string XmlE_AlertCam = "E_ALERTCAMERA";
        private const string XmlSE_AlertCam = "SE_ALERTCAMERA";
        private const string XmlS_AlertCam = "S_ALERTCAMERA";
        private const string XmlSW_AlertCam = "SW_ALERTCAMERA";
        private const string XmlW_AlertCam = "W_ALERTCAMERA";
        private const string XmlNW_AlertCam = "NW_ALERTCAMERA";

        private const string Xml_PTZCam = "PTZCAMERA";
        private const string Xml_AlertPTZCam = "ALERTPTZCAMERA";

        private const string PTZYES = "PTZYES";
        private const string PTZNO = "PTZNO";

        private const string LBLTAGSEP = ":";

        /// <summary>
        /// These are fixed design sizes in pixels. If the live video sits at LiveVideoLEFT 8 with a
        /// width of 184 inside a 198-wide panel, 6 pixels remain on its right.
        /// </summary>
        internal const int PanelVideoDESIGNX = 198;
        internal const int PanelVideoDESIGNY = 224;

        internal const int LiveVideoDESIGNX = 184;
        internal const int LiveVideoDESIGNY = 128;
        internal const int LiveVideoLEFT = 8;

        /// <summary>
        /// A one-character dash separator is kept next to two named index positions, 0 and 1, so
        /// that code reading separated parts can name its positions instead of using bare numbers.
        /// </summary>
        internal const string CAM_CAMIDCHAR = "-";
        internal const int CIDSERVERIP = 0;
        internal const int CIDCAMINDEX = 1;

        private const short SLOTNO = 0;

        /// <summary>
        /// These are the two viewer choices. iCurrVideoViewer starts on MIVIBEX.
        /// </summary>
        private const int JAVA = 1;
        private const int MIVIBEX = 2;

        private const short NONE = 0;
        private const short STEELGRAY = 1;
        private const short AQUABLUE = 2;

        private const int NO_FISHEYECAM = 0;

        private const string ERR_READERMODE = "Cannot edit map in Reader mode";
        #endregion Control contants

        #region Variables used in class

        /// <summary>
        /// The constructor indexes imgListIcons with VIDZERV_ICO and CAMERA_ICO. The designer-built
        /// image list must therefore already hold at least two images, or the read throws and is
        /// caught by the constructor's error handler.
        /// </summary>
        private const int VIDZERV_ICO = 0;
        private const int CAMERA_ICO = 1;
        private const int SITENAME_ICO = 2;
        private const int DOOR_ICO = 3;
        private const int AX_ICO = 4;
        private const int VX_ICO = 5;
        private const int ACCESSCTRL_ICO = 6;
        private const string ModuleName = "MapControl";

        /// <summary>
        /// Starts false, so a freshly built control reports that no live video is playing.
        /// </summary>
        private bool bPlayingVideo = false;

        //Mivibex specific
        internal string strPROTOCOL = PelneMex.CommonLib.ProtocolPrefix;

        //See if this a newly created map (vs load)
        private bool bNewMap = false;

        //frame rate used in live video playback
        private Int16 siFrameRate = 20;

        internal PelneMex.CommonLib.VideoCodec CurrCodec = (PelneMex.CommonLib.VideoCodec)1;

        private bool IsCurrCamLoggedIn = false;
        private bool bUseIpp = false;
        private bool bMegaPixelCamera = false;
        private int iFishEyeCam = NO_FISHEYECAM;

        //ZButton
        internal ZButton.ZButton.ThemeColor enumTheme = ZButton.ZButton.ThemeColor.None;

        //Mivibex v2.0
        private int iCurrVideoViewer = MIVIBEX;

        //Variable to store Map Editor / Reader mode
        //Variable which determines which mode the ActiveX would work
        //1 for Map View reader, 0 for Map editing
        private bool bIsMapReader = false;

        //This variable would determine whether the left pane would be shown or not
        //if this variable is true then we would show the Dependency Control Panel
        //else we would show the Reader Mode Panel
        private bool bShowLeftPanel = true;

        //bShowSpot determines whether the Spot Window would be shown in the non fullscreen mode or not.
        //This variable would be used in stretch, fullscreen and normal mode (but not in PIP mode).
        private bool bShowSpot = true;

        //This variable is used to determine if the PreMap would go in zoom in or zoom out mode
        private bool bZViewMode = false;

        //Variable is used to determine if the mode is OV mode or not
        private bool bOVMode = false;

        //Variable bShowLivePanel is used to determine if the mode is edit or read-only
        private bool bShowLivePanel = true;

        //This variable would be used to track the Camera nodes from Camera tree being onmouseover
        //and highlight the map linked to these nodes. Used only in Javascript registration mode.
        private bool bEnableHotTrackOnCameraTree = false;

        /// <summary>
        /// Created when the field initialisers run, which happens before InitializeComponent in the
        /// constructor, so it already exists once any designer-wired code runs.
        /// </summary>
        private LorlaTra.SupportClass objSupport = new LorlaTra.SupportClass();

        //Used to Indicate whether custom images are used or not
        private bool bCustomImage = false;

        /// <summary>
        /// Image Libraries for default map images
        /// Blue as in Blue boxes, Brown - as in Brown boxes
        /// </summary>

        internal string strCurrDeviceImgLib = "/images/" + mImageLib;

        //Default Camera Images
        internal string strDefNO_CAMPath = "/No-Camera.gif";
        /// <summary>
        /// Every default image path starts with a "/" (a separator GDI+ reads here and on Windows) so it can be appended directly to a
        /// folder path that has no trailing separator.
        /// </summary>
        internal string strDefN_CAMPath = "/N-baseCamera.gif";
        internal string strDefNE_CAMPath = "/NE-baseCamera.gif";
        internal string strDefE_CAMPath = "/E-baseCamera.gif";
        internal string strDefSE_CAMPath = "/SE-baseCamera.gif";
        internal string strDefS_CAMPath = "/S-baseCamera.gif";
        internal string strDefSW_CAMPath = "/SW-baseCamera.gif";
        internal string strDefW_CAMPath = "/W-baseCamera.gif";
        internal string strDefNW_CAMPath = "/NW-baseCamera.gif";
        /// <summary>
        /// The alert image names mirror the base names above, with "alert" in place of "base".
        /// Every direction therefore has one normal file and one alert file.
        /// </summary>
        internal string strDefN_ALERTCAMPath = "/N-alertCamera.gif";
        internal string strDefNE_ALERTCAMPath = "/NE-alertCamera.gif";
        internal string strDefE_ALERTCAMPath = "/E-alertCamera.gif";
        internal string strDefSE_ALERTCAMPath = "/SE-alertCamera.gif";
        internal string strDefS_ALERTCAMPath = "/S-alertCamera.gif";
        internal string strDefSW_ALERTCAMPath = "/SW-alertCamera.gif";
        internal string strDefW_ALERTCAMPath = "/W-alertCamera.gif";
        internal string strDefNW_ALERTCAMPath = "/NW-alertCamera.gif";
        /// <summary>
        /// The PTZ entries use dome images and carry no direction, which matches PTZ and ALERT_PTZ
        /// being single values rather than eight each.
        /// </summary>
        internal string strDefPTZCAMPath = "/baseDome.gif";
        internal string strDefALERTPTZCAMPath = "/alertDome.gif";

        //Default Image for Doors in Camera Map
        internal string strDefDOORLOCKEDPath = "/door_locked.gif";
        /// <summary>
        /// The door images keep the same leading "/" form as the camera images, so they can be
        /// joined to a folder path in the same way.
        /// </summary>
        internal string strDefDOORUNLOCKEDPath = "/door_unlocked.gif";
        internal string strDefDOORRESETPath = "/door_reset.gif";
        internal string strDefDOORLOCKEDALERTPath = "/door_locked_alert.gif";
        internal string strDefDOORUNLOCKEDALERTPath = "/door_unlocked_alert.gif";
        internal string strDefDOORDISABLEDPATH = "/door_disabled.gif";

        //Cursor Path
        private string strCursorIconPath = "\\images";
        /// <summary>
        /// Unlike the device image paths, the cursor paths use backslashes. Both pieces begin with
        /// a separator, so joining strCursorIconPath and strCursorCamera in order gives
        /// "\images\camera.ico", and that can be appended to a folder path with no trailing
        /// separator.
        /// </summary>
        private string strCursorCamera = "\\camera.ico";
        private string strCursorDoorReader = "\\doorReader.ico";

        /// <summary>
        /// Store map tree splitter default settings
        /// </summary>
        private int miSplitterTreeVwPicX = 200;
        /// <summary>
        /// These are pixel defaults stored with miSplitterTreeVwPicX so the splitter layout can be
        /// put back to known sizes.
        /// </summary>
        private int miSplitterTreeVwY = 192;
        private int miSplitterTreeVwToolboxY = 46;

        //Map Extension and FileFilter changed to .tmf (mivibex map file)
        private string FILEXTN = "TMF";

        /// <summary>
        /// These are only fallback values. The constructor overwrites both with the screen
        /// coordinates of the map picture's lower-right corner, and they keep 1010 by 670 only if
        /// the constructor's guarded block throws before that assignment.
        /// </summary>
        private int ScreenWidth = 1010;
        private int ScreenHeight = 670;

        #endregion Variables used in class

        /// <summary>
        /// Stays null until a spot window is created. Dispose checks for null before disposing it,
        /// so a control that never opened one tears down without error.
        /// </summary>
        private frmSpotWindow SpotWindow = null;

        private frmSelImageLib SelectImageLib = null;

        private string prevNodeTxt="";

        private int mOrigSpotWindowsWidth;
        private int mOrigSpotWindowsHeight;

        #region Map data
        private LorlaTra.Map.MapCollectionInfo objMapColInfo;
        /// <summary>
        /// Because this table is static, one copy is shared by every MapCreator instance in the
        /// application domain, not held per control.
        /// </summary>
        private static Hashtable htMapList;
        private LorlaTra.Map.MapInfo objMapInfo;
        private Hashtable htServerList;
        /// <summary>
        /// SortedList keeps its entries ordered by key and throws on Add when a key is already
        /// present. Code that assigns devices, map links or labels has to look a key up or replace
        /// it rather than add it twice.
        /// </summary>
        private SortedList slAssignedDevices;
        private SortedList slAssignedMapLinks;
        private SortedList slLabelList;
        private ArrayList alCameraIdList;
        private ArrayList alPicList;
        private string sMapFileName;
        private bool blblMouseDown;
        private bool bpicMouseDown;
        private bool bSave;
        private bool bLabelLock;
        private bool btreeCameraClicked;
        private bool btreeMapListClicked;
        private string currCameraName;
        private string currCameraBrand;
        private string strCURSOR_FILE;
        private string strCurrZerverIP;
        private string strCurrServerName;
        private short siCamIndex;
        private bool bPTZ;
        private string strUserName;
        private string strPassword;
        private string strCurrCamId;
        private bool bMapLoaded;
        private string strCustomImageXmlPath;
        #endregion Map data

        private System.Windows.Forms.MenuItem ctxtmnuDeleteMap;
        private System.Windows.Forms.MenuItem ctxtmnuReplaceMapImage;
        private System.Windows.Forms.MenuItem ctxtmnuDeleteAllDevices;

        #region Custom camera images
        private string strCustNO_CAMPath;
        private string strCustN_CAMPath;
        private string strCustNE_CAMPath;
        private string strCustE_CAMPath;
        private string strCustSE_CAMPath;
        private string strCustS_CAMPath;
        private string strCustSW_CAMPath;
        private string strCustW_CAMPath;
        private string strCustNW_CAMPath;
        private string strCustN_ALERTCAMPath;
        private string strCustNE_ALERTCAMPath;
        private string strCustE_ALERTCAMPath;
        private string strCustSE_ALERTCAMPath;
        private string strCustS_ALERTCAMPath;
        private string strCustSW_ALERTCAMPath;
        private string strCustW_ALERTCAMPath;
        private string strCustNW_ALERTCAMPath;
        private string strCustPTZCAMPath;
        private string strCustALERTPTZCAMPath;
        #endregion Custom camera images

        private Mivibex.Lib.LocalManager mLocalManager;

        #region Images
        /// <summary>
        /// These two are filled by the constructor from imgListIcons. They remain null if the
        /// constructor's guarded block fails before those lines.
        /// </summary>
        internal System.Drawing.Image iconSERVER;
        internal System.Drawing.Image iconCAMERA;
        internal System.Drawing.Image imgNO_CAMERA;
        internal System.Drawing.Image imgN_CAMERA;
        internal System.Drawing.Image imgNE_CAMERA;
        internal System.Drawing.Image imgE_CAMERA;
        internal System.Drawing.Image imgS_CAMERA;
        internal System.Drawing.Image imgSE_CAMERA;
        internal System.Drawing.Image imgSW_CAMERA;
        internal System.Drawing.Image imgW_CAMERA;
        internal System.Drawing.Image imgNW_CAMERA;
        internal System.Drawing.Image imgN_ALERTCAMERA;
        internal System.Drawing.Image imgNE_ALERTCAMERA;
        internal System.Drawing.Image imgE_ALERTCAMERA;
        internal System.Drawing.Image imgSE_ALERTCAMERA;
        internal System.Drawing.Image imgS_ALERTCAMERA;
        internal System.Drawing.Image imgSW_ALERTCAMERA;
        internal System.Drawing.Image imgW_ALERTCAMERA;
        internal System.Drawing.Image imgNW_ALERTCAMERA;
        internal System.Drawing.Image imgPTZCAMERA;
        internal System.Drawing.Image imgALERTPTZCAMERA;
        internal System.Drawing.Image img_DOORLOCKED;
        internal System.Drawing.Image img_DOORUNLOCKED;
        internal System.Drawing.Image img_DOORRESET;
        internal System.Drawing.Image img_DOORLOCKEDALERT;
        internal System.Drawing.Image img_DOORUNLOCKEDALERT;
        internal System.Drawing.Image img_DOORDISABLED;
        #endregion Images

        #region Controls
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.Panel panelCmdBtn;
        internal System.Windows.Forms.Label CurrLabel;
        private System.Windows.Forms.PictureBox CurrPicBox;
        private System.Windows.Forms.Label lblDummy;
        private ZButton.ZButton btnLoadCamera;
        private System.Windows.Forms.ImageList imgListIcons;
        private System.Windows.Forms.PictureBox picMap;
        private System.Windows.Forms.PictureBox picLink;
        private System.Windows.Forms.Panel panelTop;
        private System.Windows.Forms.Panel panelLeft;
        private System.Windows.Forms.ToolTip toolTipText;
        private System.Windows.Forms.MenuItem mnuDelete;
        private System.Windows.Forms.MenuItem mnuLinkMap;
        private System.Windows.Forms.MenuItem mnuEditLinkedMap;
        private System.Windows.Forms.MenuItem mnuDeleteLink;
        private System.Windows.Forms.ContextMenu ctxtmnuMapTree;
        private System.Windows.Forms.MenuItem mnuRefresh;
        private System.Windows.Forms.Label lblToolBox;
        private System.Windows.Forms.Label lblMapLink;
        private System.Windows.Forms.MenuItem mnuLockPosition;
        private System.Windows.Forms.ListView lstvwDirection;
        private System.Windows.Forms.MenuItem mnuRotate180;
        private System.Windows.Forms.MenuItem mnuRotate90;
        private System.Windows.Forms.MenuItem mnuRotate45;
        private System.Windows.Forms.Label lblCameras;
        private System.Windows.Forms.ComboBox cmbCameras;
        private System.Windows.Forms.CheckBox chkCameraDesc;
        private System.Windows.Forms.Label lblDirection;
        private System.Windows.Forms.Panel panelPicTopDetails;
        private System.Windows.Forms.Panel panelRightDetails;
        private System.Windows.Forms.Panel panelFillDetails;
        private System.Windows.Forms.Label labelSvrCamera;
        private System.Windows.Forms.Panel panelTreeView1;
        private System.Windows.Forms.Splitter splitterTreeView;
        private System.Windows.Forms.Splitter splitterTreeVwPic;
        private System.Windows.Forms.Panel panelToolBox;
        private System.Windows.Forms.Splitter splitterTreeVwToolBx;
        private System.Windows.Forms.Label lblMapName;
        private System.Windows.Forms.TextBox txtMapName;
        private System.Windows.Forms.Panel panelTVw2_ToolBx;
        private System.Windows.Forms.ContextMenu ctxtmnuCameraTree;
        private ZButton.ZButton btnStop;
        private ZButton.ZButton btnPlay;
        private System.Windows.Forms.Label lbLiveVideo;
        private System.Windows.Forms.MenuItem mnuLockPosition2;
        private System.Windows.Forms.MenuItem mnuDelete2;
        private System.Windows.Forms.MenuItem mnuLiveVideo;
        private System.Windows.Forms.Label lblMapList;
        private System.Windows.Forms.Panel panelTreeView2;
        private System.Windows.Forms.ComboBox cmbDirection;
        private System.Windows.Forms.Panel panelOVLogo;
        private System.Windows.Forms.PictureBox picOVLogo;
        private ZButton.ZButton btnNewMap;
        private ZButton.ZButton btnEditMap;
        private ZButton.ZButton btnSaveMap;
        private System.Windows.Forms.Panel panelMapCmdBtn;
        private System.Windows.Forms.Panel panelCameraCmdBtn;
        private System.Windows.Forms.Panel panelVideoCmdBtn;
        private System.Windows.Forms.Panel panelRight;
        private System.Windows.Forms.Panel panelPicBox;
        private ZTreeViewControl.ZTreeView treeCamera;
        internal System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ImageList imgLstCamImages;
        private DrareRa.ViewControl vcLiveVideo;
        private System.Windows.Forms.MenuItem mnuMonitor;
        private System.Windows.Forms.MenuItem ctxtmnuLabelSep1;
        private System.Windows.Forms.MenuItem ctxtmnuLabelSep2;
        private System.Windows.Forms.MenuItem ctxtmnuLblNoDirSep1;
        private System.Windows.Forms.MenuItem mnuMonitor2;
        private System.Windows.Forms.CheckBox chkShowSpot;
        /// <summary>
        /// The designer registers disposable components in this container. Dispose releases it only
        /// on the explicit-dispose path, and only when it is not null.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ContextMenu ctxtmnuLblCreator;
        private System.Windows.Forms.ContextMenu mnuLblCreatorNoDir;
        private System.Windows.Forms.ContextMenu ctxtmnuLblReader;
        private System.Windows.Forms.MenuItem mnuPlayLiveVideo;
        private System.Windows.Forms.MenuItem mnuPlayLargeLiveVideo;
        private System.Windows.Forms.MenuItem mnuListCameraMaps;
        private System.Windows.Forms.MenuItem mnuAckAllAlert;
        private System.Windows.Forms.ContextMenu mnuMapLink;
        private ZButton.ZButton btnLarge;
        private ZTreeViewControl.ZTreeView treeViewMapList1;
        private ZTreeViewSearch.ztvSearchCtrl treeViewMapList;
        private ZButton.ZButton btnClearMap;
        private ZButton.ZButton btnLoadMap;
        private System.Windows.Forms.Button btnShowHideToolboxPanel;
        private System.Windows.Forms.MenuItem mnuItmOpenDoor;
        private System.Windows.Forms.MenuItem mnuItmCloseDoor;
        private System.Windows.Forms.MenuItem mnuItemOpen_Door;
        private System.Windows.Forms.MenuItem mnuItemClose_Door;
        private System.Windows.Forms.MenuItem mnuItmResetDoor;
        private System.Windows.Forms.Label lblEditorMode;
        private System.Windows.Forms.MenuItem mnuItemOpen_Door_Steady;
        private System.Windows.Forms.MenuItem mnuItmOpenDoorSteady;
        private System.Windows.Forms.ContextMenu ctxtmnuServerTree;
        private System.Windows.Forms.MenuItem mnuItmOpenAllDoors;
        private System.Windows.Forms.MenuItem mnuItmOpenAllDoorsSteady;
        private System.Windows.Forms.MenuItem mnuItmCloseAllDoors;
        private System.Windows.Forms.MenuItem mnuItmResetAllDoors;
        private System.Windows.Forms.MenuItem mnuItemAssoc_Cams;
        private System.Windows.Forms.MenuItem mnuItmAssocCams;
        private System.Windows.Forms.MenuItem mnuItmRefreshConn;
        private System.Windows.Forms.MenuItem mnuItemReset_Door;
        #endregion Controls

        #region Event handlers
        private TreeLiveVideoClickedHandler evtTreeLiveVideoClicked;
        private LoadCameraClickedHandler evtLoadCameraClicked;
        private NewMapClickedHandler evtNewMapClicked;
        private LoadMapClickedHandler evtLoadMapClicked;
        private SaveMapClickedHandler evtSaveMapClicked;
        private treeCamItemDragHandler evtTreeCamItemDrag;
        private picMapDragEnterHandler evtPicMapDragEnter;
        private picMapDragDropHandler evtPicMapDragDrop;
        private picMapClickedHandler evtPicMapClicked;
        private PlayLiveVideoClickedHandler evtPlayLiveVideoClicked;
        private MonitorCameraClickedHandler evtMonitorCameraClicked;
        private SpotWindowFullScreenClickedHandler evtSpotWindowFullScreenClicked;
        private MapEventHandler evtMapEvent;
        private CameraDblClickedHandler evtCameraDblClicked;
        private treeMapListSelectedHandler evtTreeMapListSelected;
        private ListCameraMapsClickedHandler evtListCameraMapsClicked;
        private AckAlertClickedHandler evtAckAlertClicked;
        private LargeVideoClickedHandler evtLargeVideoClicked;
        private ZoomInClickedHandler evtZoomInClicked;
        private ZoomOutClickedHandler evtZoomOutClicked;

        /// <summary>
        /// Like any C# field-like event, this stays null until a handler subscribes.
        /// </summary>
        public event EventHandler<EventArgs> OnAccessControlCommand;
        #endregion Event handlers

        /// <summary>
        /// InitializeComponent runs first and outside the try block. Every control the later steps
        /// touch (vcLiveVideo, imgListIcons, treeCamera, picMap) must exist before that block
        /// starts, and any failure inside InitializeComponent itself reaches the caller.
        /// </summary>
        public MapCreator()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            // Any failure in the setup below is reported through showError and not rethrown. The
            // control is still constructed, but later steps are skipped once one step fails, for
            // example the ScreenWidth and ScreenHeight update.
            try
            {
                // This gives the live video area the system control colour from
                // KnownColor.Control, rather than a fixed colour value.
                this.vcLiveVideo.setMivibexCtrlBackColor(Color.FromKnownColor(KnownColor.Control));

                //Set up for Tree Icons
                iconSERVER 							= this.imgListIcons.Images[VIDZERV_ICO];
                // This uses the icon index constants, so the server and camera icons come from
                // positions 0 and 1 of the same image list.
                iconCAMERA 							= this.imgListIcons.Images[CAMERA_ICO];
                // This turns the tree's cursor file setting into a path under the application's
                // startup folder. It assumes the value is still relative at this point, and
                // running this line a second time on the same tree would add the prefix twice.
                this.treeCamera.CURSOR_FILE 		= Application.StartupPath + @"\" + this.treeCamera.CURSOR_FILE;
                // This fixes the live video control to a single-camera view for this control.
                this.vcLiveVideo.CamViewLayout 		= ViewControl.ViewLayout.SingleCam;

                // The point passed in is picMap's location within its parent plus picMap's size,
                // and PointToScreen converts it from picMap's own client coordinates to screen
                // coordinates. For example, a location of (10,20) and a size of 300 by 200 give
                // the point (310,220), which is then converted.
                Point ptScreen = this.picMap.PointToScreen(new Point(this.picMap.Location.X + this.picMap.Width, this.picMap.Location.Y + this.picMap.Height));
                ScreenWidth = ptScreen.X;
                ScreenHeight = ptScreen.Y;
            }
            catch(Exception exp)
            {
                // The first argument names where the failure happened, so the report shows it came
                // from construction rather than from some later action.
                showError("MapCreator Constructor", exp);
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // This runs before the disposing check, so the spot window is closed on both the
            // explicit-dispose path and the finalizer path.
            this.closeSpotWindow();
            // Other managed objects, the spot window and the component container, are released
            // only when Dispose was called explicitly with disposing set to true.
            if( disposing )
            {
                if (SpotWindow != null)
                    SpotWindow.Dispose();

                if (components != null)
                {
                    components.Dispose();
                }
            }
            // The base class is disposed last, after this control's own resources, so those are
            // released while the base control is still intact.
            base.Dispose( disposing );
        }
    }
}
