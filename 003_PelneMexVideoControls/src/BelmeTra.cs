/*
 * Wraps three video players in one WinForms control: an MPEG player, an ACC live ActiveX control
 * and an ACC playback wrapper, chosen by the codec and player mode that init receives. A host
 * calls init first, then setSearchParams or openFile for recorded or file playback, then
 * playVideo. Live playback runs on a background thread: it probes the camera's RTSP port, asks the
 * CGI controller for the stream URL, then hands the stream start back to the UI thread.
 * CurrVideoCodec, CurrPlayerMode and mbWasPreviouslyStarted are the shared state that every start,
 * stop and toolbar routine branches on, and playVideo, openFile and stopVideo lock on the same
 * instance. PTZ buttons and arrow keys set a command on the PTZ controller, send it once and let
 * TimerPTZ repeat it until release, while playback buttons and issuePlaybackCommand send pause,
 * direction and speed to the player that matches the codec.
 */
using System;
using System.Collections;
using System.IO;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Diagnostics;
using System.Windows.Forms;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Net;

using PelneMex;
using PelneMex.VideoControls;
using PlayerMode = PelneMex.CommonLib.PlayerMode;
using VideoCodec = PelneMex.CommonLib.VideoCodec;
using EPtzType = PelneMex.CommonLib.EPtzType;
using PlaybackSpeed = PelneMex.CommonLib.PlaybackSpeed;
using PlaybackCmd = PelneMex.CommonLib.PlaybackCmd;
using PtzCmd = PelneMex.CommonLib.PtzCmd;

namespace PelneMex.VideoControls
{
	/// <summary>
	/// Control that plays live or recorded video. This is a wrapper around the MPEG
	/// and ACC video controls.
	/// </summary>
	public class BelmeTra : UserControl
	{
		/// <summary>
		/// Holds the tooltip and both image lists that InitializeComponent creates; Dispose
		/// releases it after the timer.
		/// </summary>
		private System.ComponentModel.IContainer components;

		//Name of the NVR
		private string mNvrNameStr;
		//Protocol Prefix Http or Https
		private string msProtocolPrefix;
		private const int BUFFERSIZE = 500;
        //Service point for the tcp connections
        private System.Net.ServicePoint mServicePoint = null;
		private System.Random mRRandom;
		//Server Timeout is 30 seconds
		private const int SERVERTIMEOUT = 30000; 
		//CGI timeouts
		private const int TIMEOUT3SEC = 3000;
		private const int TIMEOUT5SEC = 5000;
        private const string CONTENT_LENGTH_HEADER_PREFIX = "Content-Length: ";
        //Thumbnail ratio is the live video dimensions to the thumbnail image dimensions ratio
		private const int THUMBNAIL_SIZE_RATIO = 5;
        //digital zoom step value
        private const int ADSTEPVALUE = 20;
        //mean - half average
        private const int MEANVALUE = 50;
        //PTZ Step timer internvals for optical zoom cameras and digital zoom units
        private const int OPTICALPTZINTERVAL = 500;
		/// <summary>
		/// The PTZType and FisheyeCam setters copy one of these into TimerPTZ.Interval. Holding a
		/// button for one second sends the first command at once and then about 11 repeats at 90 ms
		/// for digital and 10 at 100 ms for fisheye, but only 2 at 500 ms for optical.
		/// </summary>
		private const int DIGITALPTZINTERVAL = 90;
		private const int FISHEYE_PTZINTERVAL = 100;
        //protocol strings
        private const string HTTP = "http://";
        private const string HTTPS = "https://";
        //Windows key messages
        private const int WM_KEYDOWN = 0x100;
        private const int WM_KEYUP = 0x101;
        private const int WM_SYSKEYDOWN = 0x104;
        private const int WM_SYSKEYUP = 0x105;
        //Pens to draw the digital zoom red data and thumbnail marked rectangle
        private Pen mPDragRectPen, mPThumbnailMarkRectPen;
        //Playback - Stop - Bool
        private bool mbWasPreviouslyStarted;
        //Critical section handle for thumbnail image
        private object mOImageSync;
        //CGI controller of the NVR
        private JaldeVan.VZCGIControl mCGIctrl;
        //Type of color of the control
        private const short NONE = 0;
        /// <summary>
        /// Theme compares against these. Any other value, NONE included, leaves the panel colors as
        /// they are and only copies the control's back color to the status label.
        /// </summary>
        private const short STEELGRAY = 1;
        private const short AQUABLUE = 2;
        //Brands of Cameras
        private const string AXIS = "axis", ARECONT = "arecont", IQEYE = "iqeye", VZ_DEMO_CAM = "vz";
        //field of imagin mode
        private const int NO_FISHEYE = 0, HORIZ_FISHEYE = 1, DOME_FISHEYE = 2;
        //default pan, tilt and zoom value
        private const float DEF_FISHEYE_PAN = 0.0f, DEF_HORIZ_FISHEYE_TILT = 0, DEF_DOME_FISHEYE_TILT = -60, DEF_FISHEYE_ZOOM = 0.5f;
        //Error constants
        private const int CLIENTTYPE_NORESPONSE = 0;
        //Timer - For PTZ Commands
        private System.Timers.Timer TimerPTZ;
        /// <summary>
        /// Cached by showToolBarButtons. playVideo, the live thread and initACCLiveVideoControl
        /// read them to decide which of the two toolbar panels to show after a start.
        /// </summary>
        private bool mbShowToolbar, mbShowPTZbuttons;
        /// <summary>
        /// Cleared before each live start and each successful openFile.
        /// </summary>
        private bool bRetryLimitReached;
        //Alert UI Parameters
        private bool mAlertTextVisible;
        /// <summary>
        /// initAlertParams creates this together with the alert and print fonts and the brush, and
        /// init calls initAlertParams.
        /// </summary>
        private StringFormat mDrawFormat;
		private Font mAlertFont, mPrintFont;
        private SolidBrush mAlertBrush;
        private Color mAlertColor;
        private string mAlertText;
    	//Printing Document Variables
		//bitmap files
		private Byte[] mDoDispVideoBMPBytes;
		/// <summary>
		/// Digital presets keyed by preset number (an int) with DigitalPreset values. init creates
		/// the table empty and loads it from the preset XML file in live mode; setPreset replaces
		/// entries one at a time and goToPreset reads them.
		/// </summary>
		private Hashtable htDigPresets;
		/// <summary>
		/// Full path of the per-camera preset file, set only by init in live mode. It is the
		/// CommonFiles DigitalPresets folder plus NVRIP, a dash, the camera index and
		/// "-digitalPresets.xml", so for camera 3 the name ends in "-3-digitalPresets.xml".
		/// </summary>
		private string strDigPresetFileName;
		private bool mbLoadFisheyeLib = false;
		private int miFisheyeCam = 0; // 0-NO_FISHEYE, 1-HORIZ_FISHEYE, 2- DOME_FISHEYE
        private int mfFisheyeViewMode = 1;//0,1,2 (each for the 3 viewing modes)
        private float mfFisheyePan, mfFisheyeTilt, mfFisheyeZoom = 0.5f;
        /// <summary>
        /// Starts at 160, the same width the designer gives the MPEG player.
        /// </summary>
        private int miDownsampleWidth = 160;
		//current player mode of the control
		private PlayerMode CurrPlayerMode;
		//current video codec of the control - mpeg or acc
		private VideoCodec CurrVideoCodec;
        private bool mbMegaPixelCamera;
        private bool mbDownsample;
        /// <summary>
        /// Set near the end of init. The live thread refuses to connect while it is false, and
        /// openFile reports a missing file only once it is true.
        /// </summary>
        private bool mbIsInitialized;
		private static string AppDataPath = Environment.GetFolderPath (Environment.SpecialFolder.CommonApplicationData);
	    /// <summary>
	    /// Machine-wide application data folder; init creates the DigitalPresets subfolder under
	    /// CommFilesPath when it is missing.
	    /// </summary>
	    private static string CommFilesPath = AppDataPath + @"/CalraNia/CommonFiles";
	    private static string AppStartupPath = AppDataPath + @"/CalraNia/" + Application.ProductName;
		//Play back video local file name
		private string mstrFileName;

		//Current recording start time
		private DateTime Playback_StartTime;
		//Current recording end time
		private DateTime Playback_EndTime;
		//Current recording destination
		private string Playback_RecDest;
		//module name used for the error logging
		private string ModuleName = "BelmeTra";
		/// <summary>
		/// Created in the constructor and connected in init. Every PTZ button, key and timer tick
		/// goes through it, and its DigitalPTZChanged event comes back through UpdateDigitalPTZ to
		/// the MPEG player.
		/// </summary>
		private VEPTZController mobjPTZControl;
		/// <summary>
		/// Decides whether FinDisplayingSec is passed on, for both codecs; for MPEG the
		/// RaiseEventForEverySecond setter also pushes the same value into the player.
		/// </summary>
		private bool bRaiseEventForEverySec = false;
		/// <summary>
		/// Becomes true only when the ActiveX control raises OnCreated; resizeComponents,
		/// showToolBarButtons and init touch the live ActiveX only after that.
		/// </summary>
		private bool ACCLiveCtrlCreated = false;
        /// <summary>
        /// Set by initACCLiveVideoControl, so playVideo configures the ACC live control once and
        /// not on every live start.
        /// </summary>
        private bool ACCLiveCtrlInitialized = false;
        /// <summary>
        /// Copies the Status of the last reconnect event and picks the message that stopVideo
        /// shows.
        /// </summary>
        private bool mMpegReconnectionInProgress = false;
        private bool mbDisposeUsed = true; 
        //VZ Time offset - hours east/west of UTC epoch
        private long mlVZTimeOffset = 0;
        //Live thread
        private System.Threading.Thread mTPlayLiveVideoThread;
        private int miReconnAttempts = 5;
        //Playback Speed cache
        private PlaybackSpeed mCurrPlaybackSpeed;
        /// <summary>
        /// Fourteen minute choices filled by createIsoMinArray and bound to cmMinIso; the selected
        /// index picks the numMins value for the ISO export request.
        /// </summary>
        IsoMin[] objIsoMin = new IsoMin[14];
        /// <summary>
        /// Set to zero each time the RTSP port probe succeeds, and counted up by the ACC retry
        /// handler for the status text.
        /// </summary>
        private int RetryAttemptCount = 0;
        //Set when the speed combo box is clicked by the user
        private bool mCmdSpeedMouseDown;
        //Digital zoom rectangle drag co-ordinates
        private int miDragStartX, miDragStartY, miDragEndX, miDragEndY;
        //Error stream
        private StreamWriter pSErrorData;
        //Currently displayed time
        public DateTime CURR_DISP_TIME;
        #region Controls
        private System.Windows.Forms.Panel panelPTZRecControls;
        private System.Windows.Forms.Button btnMoveLeft;
        private System.Windows.Forms.Button btnMoveRight;
        private System.Windows.Forms.Button btnMoveDown;
        private System.Windows.Forms.Button btnZoomIn;
        private System.Windows.Forms.Button btnMoveUp;
        private System.Windows.Forms.ToolTip toolTipVideoCtrl;
        private System.Windows.Forms.Button btnFullScreen;
        private System.Windows.Forms.Button btnCameraControl;
        private System.Windows.Forms.NumericUpDown numUpDownPreset;
        private System.Windows.Forms.Button btnPanic;
        private System.Windows.Forms.ImageList imgListColors;
        private System.Windows.Forms.Button btnGoToPreset;
        private System.Windows.Forms.Button btnSetPreset;
        private System.Windows.Forms.Button btnZoomOut;
        private ADMpegVideo adMpegCtrl;
        private System.Windows.Forms.Panel panelPBToolBar;
        private System.Windows.Forms.Panel panelTop;
        private System.Windows.Forms.Panel panelSearch;
        private System.Windows.Forms.ComboBox cmbMin;
        private System.Windows.Forms.DateTimePicker dtTimePickStartDate;
        private System.Windows.Forms.ComboBox cmbHour;
        private System.Windows.Forms.Label lblColon1;
        private System.Windows.Forms.Button btnSearch;
        private System.Windows.Forms.Panel panelPlayControls;
        private System.Windows.Forms.Button btnPlay;
        private System.Windows.Forms.ComboBox cmbSpeed;
        private System.Windows.Forms.Button btnReverse;
        private System.Windows.Forms.Button btnPause;
        private System.Windows.Forms.Button btnForward;
        private System.Windows.Forms.Button btnStop;
        private System.Windows.Forms.Button btnPBPrint;
        private System.Windows.Forms.Button btnLiveVideo;
        private System.Windows.Forms.Button btnSync;
        private System.Windows.Forms.Button btnViewSnapShots;
        private System.Windows.Forms.Button btnISO;
        private System.Windows.Forms.Button btnToggle;
        private System.Windows.Forms.ImageList imgListIcons;
        private System.Windows.Forms.Button btnPrint;
        /// <summary>
        /// InitializeComponent doesn't build this; the constructor creates it only outside design
        /// mode, so it can be null.
        /// </summary>
        private AxNVRVIDEOLib.AxVelnerioVideoCtrl ACCLiveVideoCtrl;
        /// <summary>
        /// init creates this on first use, for ACC in a non-live mode. It stays null for MPEG and
        /// for ACC live, so most callers check it first.
        /// </summary>
        private ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl ACCPlaybackCtrl;
        private System.Windows.Forms.Panel panelISOControl;
        private System.Windows.Forms.GroupBox grpBoxExportISO;
        private System.Windows.Forms.Button btnGo;
        private System.Windows.Forms.Label lblColon;
        private System.Windows.Forms.ComboBox cmbMinIso;
        private System.Windows.Forms.ComboBox cmbHourIso;
        private System.Windows.Forms.Label lblStartAt;
        private System.Windows.Forms.ComboBox cmMinIso;
        private System.Windows.Forms.Label lblExport;
        private System.Windows.Forms.Button btnHide;
        #endregion
        #region Events
        //Event handler for button mousedown event
        public delegate void ButtonMouseDownHandler(object sender, PelneMex.CommonLib.BtnType enumBtnType, MouseEventArgs e);
        //Event handler for retry limit reached
        public delegate void RetryLimitReachedHandler();
        //Event handler for finished displaying second
        public delegate void FinDispSecHandler(object sender, System.DateTime Timestamp);
        //Callbacks to update the status label from other threads
        private delegate void SetLabelCallback(string text);
        private delegate void SetLabelVisibleCallback(string text, bool bShow);
        #endregion
        #region PrivateVariable fields
		#endregion
        #region Properties
        [Description("Gets or sets the error stream")]
		[Category("Functionality")]
		public StreamWriter errorStreamWriter
		{
			get{return pSErrorData;}
			set{pSErrorData = value;}
		}
		//Zerver IP Address
		private string psZerverIP;
		[Description("Gets or sets the Zerver IP")]		
		[Category("Functionality")]
		public string NVRIP{
			set
			{
				// Each set replaces the CGI controller with a new one built from the IP alone.
				// This setter doesn't carry over the credentials or the ENCRYPTED flag given to
				// the old controller, so init sets NVRIP before UserName, Password and ENCRYPTED.
				psZerverIP = value;
				mCGIctrl = new JaldeVan.VZCGIControl(psZerverIP);
			}
			get{return psZerverIP;}
		}
		
		//Camera Name
		private string psCameraName;
		[Description("Gets or sets the Camera Name")]		
		[Category("Functionality")]
		public string CameraName{
			set{psCameraName = value;}
			get{return psCameraName;}
		}

		//Camera index
		private int piCamIndex;
		[Description("Gets or sets the Camera Index")]
		[Category("Functionality")]
		public int CamIndex{
			set{piCamIndex = value;}
			get{return piCamIndex;}
		}
		//Camera Brand
		private string psCameraBrand;
		[Description("Gets or sets the Camera Brand")]
		[Category("Functionality")]
		public string CameraBrand{
			set{psCameraBrand = value;}
			get{return psCameraBrand;}
		}
        [Description("Gets or sets the Raise Event for every second")]
        [Category("Functionality")]
		public bool RaiseEventForEverySecond
		{
            set
            {
				bRaiseEventForEverySec = value;
				// For MPEG the player's own flag is the one the getter reads back; the local copy
				// still drives the ACC path and adMpegCtrl_FinDisplayingSec.
				if (CurrVideoCodec.Equals(VideoCodec.MPEG))
					adMpegCtrl.setRaiseEventForEverySecond(value);
            }
            get{
				if (CurrVideoCodec.Equals(VideoCodec.MPEG))
					return adMpegCtrl.getRaiseEventForEverySecond();
				else
					return bRaiseEventForEverySec;
            }
		}
		private int piViewFR;
		[Description("Gets or sets the viewing frame rate")]
		[Category("Functionality")]
		public int ViewFR
		{
			set{piViewFR = value;}
			get{return piViewFR;}
		}
		private EPtzType pEPTZType;
		[Description("Gets or sets the PTZ type")]
		[Category("Functionality")]
		public EPtzType PTZType
		{
			set
			{
				try
				{
					pEPTZType = value;
					// Digital mode shows the Set Preset button and uses image-list entries 6 to 11
					// for up, down, left, right, zoom in and zoom out; other types use entries 0
					// to 5 in the same order.
					if(value == EPtzType.Digital)
					{
						//digital presets can be set by the user
						btnSetPreset.Visible = true;
						btnMoveUp.Image = imgListIcons.Images[6];
						btnMoveDown.Image = imgListIcons.Images[7];
						btnMoveLeft.Image = imgListIcons.Images[8];
						btnMoveRight.Image = imgListIcons.Images[9];
						btnZoomIn.Image = imgListIcons.Images[10];
						btnZoomOut.Image = imgListIcons.Images[11];
						// The FisheyeCam setter also writes TimerPTZ.Interval, so whichever of the
						// two runs last decides the repeat rate.
						TimerPTZ.Interval = DIGITALPTZINTERVAL;
					}
					else
					{
						btnSetPreset.Visible = false;
						btnMoveUp.Image = imgListIcons.Images[0];
						btnMoveDown.Image = imgListIcons.Images[1];
						btnMoveLeft.Image = imgListIcons.Images[2];
						btnMoveRight.Image = imgListIcons.Images[3];
						btnZoomIn.Image = imgListIcons.Images[4];
						btnZoomOut.Image = imgListIcons.Images[5];
						TimerPTZ.Interval = OPTICALPTZINTERVAL;
					}
				}
				catch(Exception ex)
				{CommonLib.logError(ModuleName, "PTZType Property", ex);}
			}
			get{return pEPTZType;}
		}
		[Description("Determines whether to use Dispose calling during live video")]
		[Category("Functionality")]
		public bool UseDispose
		{
			set{mbDisposeUsed = value;}
			get{return mbDisposeUsed;}
		}
		private bool pbClickEnabled;
		[Description("Gets or sets the Click Enabled")]
		[Category("Functionality")]
		public bool ClickEnabled
		{
			set{
					pbClickEnabled = value;
				}
			get{return pbClickEnabled;}
		}
		
		//Type of communication
		private bool pbEncrypted;
		[Description("Gets or sets type of communication")]
		[Category("Functionality")]
		public bool Encrypted
		{
			set{
                    // The constructor sets Encrypted to false, so the prefix is plain http until a
                    // caller sets true, which selects https.
                    pbEncrypted = value;
                    //Mpt - 436
                    if (value.Equals(true))
                        msProtocolPrefix = HTTPS;
                    else
                        msProtocolPrefix = HTTP;
                }
			get{return pbEncrypted;}
		}

		private string psUserName;
		[Description("Gets or sets the UserName")]
		[Category("Functionality")]
		public string UserName
		{
			set
			{
				psUserName = value;
				// Forwarded only when a CGI controller exists, which is after NVRIP has been set;
				// otherwise only the field keeps the name.
				if(mCGIctrl != null)
				{mCGIctrl.USERNAME = value;}
			}
			get{return psUserName;}
		}
		
		//Password
		private string psPassword;
		[Description("Gets or sets the Password")]
		[Category("Functionality")]
		public string Password
		{
			set
			{
				psPassword = value;
				if(mCGIctrl != null)
				{mCGIctrl.PASSWORD = value;}
			}
			get{return psPassword;}
		}
        private System.Windows.Forms.Label mLblStatus;
		private bool bAutoStart = false;
		public bool AutoStart
		{
			set{
				bAutoStart = value;
				// Setting true starts playback at once in the current mode, so it belongs after
				// init; in live mode before init, the thread only reports that the control must be
				// initialized.
				if(bAutoStart == true)
				{
					this.playVideo(CurrPlayerMode);
				}				
			}
			get{return bAutoStart;}
		}
		public Color StatusLblBackColor
		{
			set{this.mLblStatus.BackColor = value;}
			get{return this.mLblStatus.BackColor;}
		}
		public BorderStyle StatusLblBorderStyle
		{
			set{mLblStatus.BorderStyle = value;}
			get{return mLblStatus.BorderStyle;}
		}	
		private int piTheme;
		public int Theme
		{
			set
			{
				// STEELGRAY and AQUABLUE each set a back color, a panel color, a spinner color and
				// one of the two background images from imgListColors.
				switch(value)
				{
					case STEELGRAY:
						this.BackColor = Color.FromArgb(224,224,224);
						panelPTZRecControls.BackColor = Color.LightGray;
						panelPTZRecControls.BackgroundImage = this.imgListColors.Images[0];
						numUpDownPreset.BackColor = Color.FromArgb(64,64,64);
						break;
					case AQUABLUE:
						this.BackColor = Color.FromArgb(224,224,224);
						panelPTZRecControls.BackColor = Color.Navy;
						numUpDownPreset.BackColor = Color.FromArgb(0,0,192);
						panelPTZRecControls.BackgroundImage = imgListColors.Images[1];
						break;
				}
				// Runs for every value, so the status label matches the control even for an
				// unknown theme.
				this.StatusLblBackColor = this.BackColor;
				piTheme = value;
			}
			get{return piTheme;}
		}
		/// <summary>
		//Virtual PTZ FisheyeHorizon and Dome
		/// </summary>
		public int FisheyeCam
		{
			get{return miFisheyeCam;}
			set
			{
				// Either fisheye mode repeats PTZ steps every 100 ms. Any other value, unlisted
				// ones included, falls back to the 500 ms optical rate, even when PTZType is
				// digital.
				if (value.Equals(HORIZ_FISHEYE) || value.Equals(DOME_FISHEYE))
				{
					TimerPTZ.Interval = FISHEYE_PTZINTERVAL;
				}
				else
				{
					TimerPTZ.Interval = OPTICALPTZINTERVAL;
				}
				miFisheyeCam = value;
			}
		}
		/// <summary>
		//Fisheye Vapix has only 3 modes of dewarping
		/// </summary>
		public int FisheyeViewMode
		{
            set
            {
                mfFisheyeViewMode = value;
            }
            get
            {
                return mfFisheyeViewMode;
            }
        }
		/// <summary>
		//Virtual PTZ FisheyeHorizon and Dome
		/// </summary>
		public float FisheyePan
		{
			set{mfFisheyePan = value;}
			get{return mfFisheyePan;}
		}
		/// <summary>
		//Virtual PTZ FisheyeHorizon and Dome
		/// </summary>
		public float FisheyeTilt
		{
            set
            {
                mfFisheyeTilt = value;
            }
            get
            {
                return mfFisheyeTilt;
            }
        }
		/// <summary>
		//Virtual PTZ FisheyeHorizon and Dome
		/// </summary>
		public float FisheyeZoom
		{
            set
            {
                mfFisheyeZoom = value;
            }
            get
            {
                return mfFisheyeZoom;
            }
        }
		//Current total recconection attempt 
		//And this number could be read by the applications for any user interface feedback
		public int TotalReconnAttempts
		{
            set
            {
                miReconnAttempts = value;
            }
            get
            {
                return miReconnAttempts;
            }
        }
		public bool MegaPixelCamera
		{
            set
            {
                mbMegaPixelCamera = value;
            }
            get
            {
                return mbMegaPixelCamera;
            }
        }
        public bool IsDownsample
        {
            set
            {
                mbDownsample = value;
            }
            get
            {
                return mbDownsample;
            }
        }
        public int DownsampleWidth
        {
            set
            {
                miDownsampleWidth = value;
            }
            get
            {
                return miDownsampleWidth;
            }
        }
        public long VZTimeOffset
        {
            get{ return mlVZTimeOffset;}
            set
            {
                // Stored first, then pushed into both playback players when they exist; the ACC
                // playback player stays null until init creates it.
                mlVZTimeOffset = value;
                if(adMpegCtrl != null)
                    adMpegCtrl.setVZTimeOffset(mlVZTimeOffset);
                if (ACCPlaybackCtrl != null)
                    ACCPlaybackCtrl.SetPlaybackNvrTimeOffSet(mlVZTimeOffset);
            }
        }
        public bool SyncPlayback
        {
            // There is no backing field: the value lives only in the MPEG player, and
            // ShowNextSecond reads it from there.
            set{adMpegCtrl.SyncPlayback = value;}
            get{return adMpegCtrl.SyncPlayback;}
        }
#endregion
        #region Events
        /// <summary>
        /// Occurs when the video control mouse is down
        /// </summary>
        [Category("Custom")]
        [Description("Fires when the mouse is down in the  BelmeTra Control")]
        public event EventHandler BelmeTraControl_MouseDown;
        /// <summary>
        /// Occurs when the video control mouse enters
        /// </summary>
        [Category("Custom")]
        [Description("Fires when the mouse enters BelmeTra Control")]
        public event EventHandler BelmeTraControl_MouseEnter;
        /// <summary>
        /// Occurs when the video control mouse leaves
        /// </summary>
        [Category("Custom")]
        [Description("Fires when the mouse leaves BelmeTra Control")]
        public event EventHandler BelmeTraControl_MouseLeave;
        /// <summary>
        /// Occurs when the button mouse is down
        /// </summary>
        [Category("Custom")]
        [Description("Fires when a button in the hover tool bar is pressed")]
        public event ButtonMouseDownHandler ButtonMouseDown;
        /// <summary>
        /// Called when the AD.Video Control RetryLimitReached is invoked
        /// </summary>
        [Category("Custom")]
        [Description("Fires when maximum number of retry attempts reached")]
        public event RetryLimitReachedHandler RetryLimitReached;
        /// <summary>
        /// Fires when the control has finished displaying the current sec
        /// </summary>
        [Category("Custom")]
        [Description("Fires when the current sec has been displayed")]
        public event FinDispSecHandler FinDisplayingSec;
        /// <summary>
        /// This event publishes when user controls the non UI operation when program is in reconnecting state
        /// </summary>
        [Category("Custom")]
        [Description("Fires when users interact with the UI during an NVR reconnection")]
        public event UpdateStatusMsg OnUpdateStatusMsg;
        // Define a delegate with exactly the same parameters as the OnUpdateStatusMsg event
        public delegate void UpdateStatusMsg(object sender, Object state);
        protected virtual void OnFinDisplayingSec(object sender, DateTime Timestamp)
        {
            // Raised only when a handler is attached; both playback paths call it with this
            // control as the sender.
            if (FinDisplayingSec != null)
                FinDisplayingSec(sender, Timestamp);
        }
        // Called back on publish of OnUpdateStatusMsg event
        // while app and control resources have been cleaned. The app may also disable
        // every usercontrol method during a reconnection if this control is awaiting reconnection
        protected virtual void StopVideoDuringNVRReconnectHandler(object sender, EventArgs e)
        {
            // Any other EventArgs type is ignored. The Status flag is stored so stopVideo can show
            // "Stopping, Please Wait..." while a reconnect runs; a false status shows "Video
            // Stopped" at once.
            EventArgsNVRReconnect p16ManualReconnEvtRaised = e as EventArgsNVRReconnect;
            if (p16ManualReconnEvtRaised != null)
            {
                mMpegReconnectionInProgress = p16ManualReconnEvtRaised.Status;
                if (mMpegReconnectionInProgress.Equals(false))
                    showStatus("Video Stopped", true);
            }
        }
        // Called back on publish of OnUpdateStatusMsg event
        // This callback hides the displayed control message (previously shown during disconnect)
        // when the published status message is empty
        protected virtual void SetStatusMsgHandler(object sender, EventArgs e)
        {
            EventArgsNVRReconnect authEvtRaised = e as EventArgsNVRReconnect;
            // Only a null or empty status message hides the label; this handler ignores non-empty
            // ones.
            if (authEvtRaised != null && string.IsNullOrEmpty(authEvtRaised.StatusMsg))
            {
                showStatus("", false);
            }
        }
		#endregion
		#region locals
        #endregion
        #region Component Designer generated code
		public BelmeTra()
		{
			// Must run first, because every line below touches controls that it creates.
			InitializeComponent();
			numUpDownPreset.Dock = DockStyle.Right;
			mOImageSync = new System.Object();
			mbWasPreviouslyStarted = false;
			mRRandom = new System.Random();
			//resize the components
			resizeComponents();
			//bring the control to the front so that it could be visible
			this.mLblStatus.BringToFront();
			// Collapses the playback toolbar to its top row, which hides the ISO export row that
			// btnISO_Click toggles later.
			panelPBToolBar.Height = panelTop.Height;

			// Mouse enter, down and move are wired here; mouse leave, key up, resize and load are
			// wired in InitializeComponent.
			this.MouseEnter += new System.EventHandler(handleMouseEnter);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(handleMouseDown);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(handleMouseMove);

            // Going through the property sets the protocol prefix to http as well as the flag.
            Encrypted = false;

			//Initialize the pens for the digital zooming functions
			mPDragRectPen = new Pen( new HatchBrush(HatchStyle.DottedDiamond, 
				Color.Red, Color.White), 2.0f);
			// The dotted red-and-white pen is for the digital zoom drag rectangle and the thin red
			// one for the thumbnail marker; Dispose releases both.
			mPThumbnailMarkRectPen = new Pen( new SolidBrush(Color.Red), 1.0f);
			
			// Created at the optical rate; the PTZType and FisheyeCam setters change the interval
			// later. No synchronizing object is set, so the Elapsed handler runs on a thread-pool
			// thread.
			TimerPTZ = new System.Timers.Timer(OPTICALPTZINTERVAL);
			TimerPTZ.Elapsed += new System.Timers.ElapsedEventHandler(TimerPTZ_Tick);

            mobjPTZControl = new VEPTZController();
			// The controller's digital position changes reach the MPEG player through
			// UpdateDigitalPTZ.
			mobjPTZControl.DigitalPTZChanged += new VEPTZController.DigitalPTZChangedHandler(UpdateDigitalPTZ);

            // Index 1 is "1 X". Setting it fires cmbSpeed_SelectedIndexChanged, which runs
            // selectSpeed(1) and records SpeedNormal.
            cmbSpeed.SelectedIndex = 1;

            CURR_DISP_TIME = DateTime.Now;

            // Preselects the first minute choice before the data source below replaces the
            // designer's item list with objIsoMin.
            cmMinIso.SelectedIndex = 0;
            // Each hour and minute item's text equals its index, so at 14:37 these select "14" and
            // "37".
            cmbHourIso.SelectedIndex = DateTime.Now.Hour;
            cmbMinIso.SelectedIndex = DateTime.Now.Minute;
            // The array must be filled before it becomes the data source; DisplayMember and
            // ValueMember name IsoMin's two read-only properties.
            createIsoMinArray();
            cmMinIso.DataSource = objIsoMin;
            cmMinIso.DisplayMember = "DisplayMem";
            cmMinIso.ValueMember = "ValueMem";

            //The code to create the ACC player control itself; which has been moved outside initialize function
            if (DesignMode.Equals(false) && ACCLiveVideoCtrl == null)
            {
                System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BelmeTra));
                this.ACCLiveVideoCtrl = new AxNVRVIDEOLib.AxVelnerioVideoCtrl();
                ((System.ComponentModel.ISupportInitialize)(this.ACCLiveVideoCtrl)).BeginInit();
                this.ACCLiveVideoCtrl.Enabled = false;
                this.ACCLiveVideoCtrl.Visible = false;
                //Add video to BelmeTra so as to be docked to the control
                this.Controls.Add(this.ACCLiveVideoCtrl);
                this.ACCLiveVideoCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
                this.ACCLiveVideoCtrl.Location = new System.Drawing.Point(0, 36);
                this.ACCLiveVideoCtrl.Name = "ACCLiveVideoCtrl";
                // The ActiveX state comes from the control's embedded resources.
                this.ACCLiveVideoCtrl.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("ACCLiveVideoCtrl.OcxState")));
                this.ACCLiveVideoCtrl.Size = new System.Drawing.Size(428, 261);
                this.ACCLiveVideoCtrl.TabIndex = 14;
                this.ACCLiveVideoCtrl.OnUnexpectedDroppedConnection += new AxNVRVIDEOLib._INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler(this.ACCLiveVideoCtrl_OnUnexpectedDroppedConnection);
                this.ACCLiveVideoCtrl.OnCreated += new System.EventHandler(this.ACCLiveVideoCtrl_OnCreated);
                this.ACCLiveVideoCtrl.OnPaneSelect += new AxNVRVIDEOLib._INvrVideoCtrlEvents_OnPaneSelectEventHandler(this.ACCLiveVideoCtrl_OnPaneSelect);
                this.ACCLiveVideoCtrl.OnIncidentDrop += new AxNVRVIDEOLib._INvrVideoCtrlEvents_OnIncidentDropEventHandler(this.ACCLiveVideoCtrl_OnIncidentDrop);
                this.ACCLiveVideoCtrl.OnCameraRetry += new AxNVRVIDEOLib._INvrVideoCtrlEvents_OnCameraRetryEventHandler(this.ACCLiveVideoCtrl_OnCameraRetry);
                ((System.ComponentModel.ISupportInitialize)(this.ACCLiveVideoCtrl)).EndInit();
            }
        }

        ~BelmeTra()
        {
            // The finalizer thread must not touch WinForms or ActiveX controls, so only what
            // Dispose(false) releases is released here; stopVideo runs on an explicit Dispose.
            Dispose(false);
        }

        //Applies the digital PTZ position to the mpeg control
        private void UpdateDigitalPTZ(DigitalPreset DigitalPTZPos)
        {
            // Applies a digital PTZ position to the MPEG player; both the controller's
            // DigitalPTZChanged event and goToPreset use this.
            adMpegCtrl.setDigitalPTZValue(DigitalPTZPos);
        }
        //Added for Digital Pan/Tilt/Zoom Presets (C#)
        private void adMpegCtrl_DigitalPTZChanged(DigitalPreset PTZVal)
        {
            //Find out which digital preset is active
            //and update each time when a PTZ command is issued
            this.mobjPTZControl.setDigitalPreset(PTZVal);
        }

		/// <summary>
		/// Builds the designer layout. The PTZ panel and a two-row playback toolbar dock at the
		/// top, the MPEG player and the status label fill the rest, and the buttons' mouse and
		/// click handlers are wired; the panels, label and player all start hidden until init,
		/// playVideo and showToolBarButtons show them.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BelmeTra));
			this.mLblStatus = new System.Windows.Forms.Label();
			this.panelPTZRecControls = new System.Windows.Forms.Panel();
			this.btnPrint = new System.Windows.Forms.Button();
			this.btnPanic = new System.Windows.Forms.Button();
			this.btnCameraControl = new System.Windows.Forms.Button();
			this.btnFullScreen = new System.Windows.Forms.Button();
			this.numUpDownPreset = new System.Windows.Forms.NumericUpDown();
			this.btnGoToPreset = new System.Windows.Forms.Button();
			this.btnSetPreset = new System.Windows.Forms.Button();
			this.btnMoveUp = new System.Windows.Forms.Button();
			this.btnMoveDown = new System.Windows.Forms.Button();
			this.btnMoveLeft = new System.Windows.Forms.Button();
			this.btnMoveRight = new System.Windows.Forms.Button();
			this.btnZoomIn = new System.Windows.Forms.Button();
			this.btnZoomOut = new System.Windows.Forms.Button();
			this.toolTipVideoCtrl = new System.Windows.Forms.ToolTip(this.components);
			this.imgListColors = new System.Windows.Forms.ImageList(this.components);
			this.panelPBToolBar = new System.Windows.Forms.Panel();
			this.panelISOControl = new System.Windows.Forms.Panel();
			this.grpBoxExportISO = new System.Windows.Forms.GroupBox();
			this.btnGo = new System.Windows.Forms.Button();
			this.lblColon = new System.Windows.Forms.Label();
			this.cmbMinIso = new System.Windows.Forms.ComboBox();
			this.cmbHourIso = new System.Windows.Forms.ComboBox();
			this.lblStartAt = new System.Windows.Forms.Label();
			this.cmMinIso = new System.Windows.Forms.ComboBox();
			this.lblExport = new System.Windows.Forms.Label();
			this.btnHide = new System.Windows.Forms.Button();
			this.panelTop = new System.Windows.Forms.Panel();
			this.panelSearch = new System.Windows.Forms.Panel();
			this.cmbMin = new System.Windows.Forms.ComboBox();
			this.dtTimePickStartDate = new System.Windows.Forms.DateTimePicker();
			this.cmbHour = new System.Windows.Forms.ComboBox();
			this.lblColon1 = new System.Windows.Forms.Label();
			this.btnSearch = new System.Windows.Forms.Button();
			this.panelPlayControls = new System.Windows.Forms.Panel();
			this.btnPlay = new System.Windows.Forms.Button();
			this.cmbSpeed = new System.Windows.Forms.ComboBox();
			this.btnReverse = new System.Windows.Forms.Button();
			this.btnPause = new System.Windows.Forms.Button();
			this.btnForward = new System.Windows.Forms.Button();
			this.btnStop = new System.Windows.Forms.Button();
			this.btnPBPrint = new System.Windows.Forms.Button();
			this.btnLiveVideo = new System.Windows.Forms.Button();
			this.btnSync = new System.Windows.Forms.Button();
			this.btnViewSnapShots = new System.Windows.Forms.Button();
			this.btnISO = new System.Windows.Forms.Button();
			this.btnToggle = new System.Windows.Forms.Button();
			this.imgListIcons = new System.Windows.Forms.ImageList(this.components);
			this.adMpegCtrl = new ADMpegVideo();
			this.panelPTZRecControls.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numUpDownPreset)).BeginInit();
			this.panelPBToolBar.SuspendLayout();
			this.panelISOControl.SuspendLayout();
			this.grpBoxExportISO.SuspendLayout();
			this.panelTop.SuspendLayout();
			this.panelSearch.SuspendLayout();
			this.panelPlayControls.SuspendLayout();
			this.SuspendLayout();
			// 
			// mLblStatus
			// 
			this.mLblStatus.BackColor = System.Drawing.Color.FromArgb(224, 224, 224);
			this.mLblStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.mLblStatus.Dock = System.Windows.Forms.DockStyle.Fill;
			this.mLblStatus.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.mLblStatus.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.mLblStatus.ForeColor = System.Drawing.SystemColors.Desktop;
			this.mLblStatus.Location = new System.Drawing.Point(0, 0);
			this.mLblStatus.Name = "mLblStatus";
			this.mLblStatus.Size = new System.Drawing.Size(404, 241);
			this.mLblStatus.TabIndex = 1;
			this.mLblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.mLblStatus.Visible = false;
			this.mLblStatus.MouseDown += new System.Windows.Forms.MouseEventHandler(this.mLblStatus_MouseDown);
			// 
			// panelPTZRecControls
			// 
			this.panelPTZRecControls.BackColor = System.Drawing.Color.Navy;
			this.panelPTZRecControls.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panelPTZRecControls.BackgroundImage")));
			this.panelPTZRecControls.Controls.Add(this.btnPrint);
			this.panelPTZRecControls.Controls.Add(this.btnPanic);
			this.panelPTZRecControls.Controls.Add(this.btnCameraControl);
			this.panelPTZRecControls.Controls.Add(this.btnFullScreen);
			this.panelPTZRecControls.Controls.Add(this.numUpDownPreset);
			this.panelPTZRecControls.Controls.Add(this.btnGoToPreset);
			this.panelPTZRecControls.Controls.Add(this.btnSetPreset);
			this.panelPTZRecControls.Controls.Add(this.btnMoveUp);
			this.panelPTZRecControls.Controls.Add(this.btnMoveDown);
			this.panelPTZRecControls.Controls.Add(this.btnMoveLeft);
			this.panelPTZRecControls.Controls.Add(this.btnMoveRight);
			this.panelPTZRecControls.Controls.Add(this.btnZoomIn);
			this.panelPTZRecControls.Controls.Add(this.btnZoomOut);
			this.panelPTZRecControls.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelPTZRecControls.ForeColor = System.Drawing.Color.Transparent;
			this.panelPTZRecControls.Location = new System.Drawing.Point(0, 66);
			this.panelPTZRecControls.Name = "panelPTZRecControls";
			this.panelPTZRecControls.Size = new System.Drawing.Size(404, 20);
			this.panelPTZRecControls.TabIndex = 4;
			this.panelPTZRecControls.Visible = false;
			// 
			// btnPrint
			// 
			this.btnPrint.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnPrint.Enabled = false;
			this.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnPrint.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnPrint.ForeColor = System.Drawing.Color.White;
			this.btnPrint.Image = ((System.Drawing.Image)(resources.GetObject("btnPrint.Image")));
			this.btnPrint.Location = new System.Drawing.Point(178, 0);
			this.btnPrint.Name = "btnPrint";
			this.btnPrint.Size = new System.Drawing.Size(16, 20);
			this.btnPrint.TabIndex = 25;
			this.toolTipVideoCtrl.SetToolTip(this.btnPrint, "Print Current Frame");
			this.btnPrint.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnPrint_MouseDown);
			// 
			// btnPanic
			// 
			this.btnPanic.BackColor = System.Drawing.Color.Transparent;
			this.btnPanic.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnPanic.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnPanic.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnPanic.ForeColor = System.Drawing.Color.FromArgb(255, 128, 0);
			this.btnPanic.Location = new System.Drawing.Point(194, 0);
			this.btnPanic.Name = "btnPanic";
			this.btnPanic.Size = new System.Drawing.Size(16, 20);
			this.btnPanic.TabIndex = 10;
			this.btnPanic.Text = "P";
			this.toolTipVideoCtrl.SetToolTip(this.btnPanic, "Panic");
			this.btnPanic.UseVisualStyleBackColor = false;
			this.btnPanic.Visible = false;
			this.btnPanic.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnPanic_MouseDown);
			// 
			// btnCameraControl
			// 
			this.btnCameraControl.BackColor = System.Drawing.Color.Transparent;
			this.btnCameraControl.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnCameraControl.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnCameraControl.ForeColor = System.Drawing.Color.Transparent;
			this.btnCameraControl.Image = ((System.Drawing.Image)(resources.GetObject("btnCameraControl.Image")));
			this.btnCameraControl.Location = new System.Drawing.Point(210, 0);
			this.btnCameraControl.Name = "btnCameraControl";
			this.btnCameraControl.Size = new System.Drawing.Size(16, 20);
			this.btnCameraControl.TabIndex = 6;
			this.btnCameraControl.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.toolTipVideoCtrl.SetToolTip(this.btnCameraControl, "Search and Playback");
			this.btnCameraControl.UseVisualStyleBackColor = false;
			this.btnCameraControl.Visible = false;
			this.btnCameraControl.MouseLeave += new System.EventHandler(this.btnCameraControl_MouseLeave);
			this.btnCameraControl.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnCameraControl_MouseDown);
			// 
			// btnFullScreen
			// 
			this.btnFullScreen.BackColor = System.Drawing.Color.Transparent;
			this.btnFullScreen.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnFullScreen.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnFullScreen.ForeColor = System.Drawing.Color.Transparent;
			this.btnFullScreen.Image = ((System.Drawing.Image)(resources.GetObject("btnFullScreen.Image")));
			this.btnFullScreen.Location = new System.Drawing.Point(226, 0);
			this.btnFullScreen.Name = "btnFullScreen";
			this.btnFullScreen.Size = new System.Drawing.Size(16, 20);
			this.btnFullScreen.TabIndex = 7;
			this.btnFullScreen.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.toolTipVideoCtrl.SetToolTip(this.btnFullScreen, "Launch Full Screen");
			this.btnFullScreen.UseVisualStyleBackColor = false;
			this.btnFullScreen.Visible = false;
			this.btnFullScreen.MouseLeave += new System.EventHandler(this.btnFullScreen_MouseLeave);
			this.btnFullScreen.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnFullScreen_MouseDown);
			// 
			// numUpDownPreset
			// 
			this.numUpDownPreset.BackColor = System.Drawing.Color.FromArgb(0, 0, 192);
			this.numUpDownPreset.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.numUpDownPreset.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.numUpDownPreset.ForeColor = System.Drawing.Color.White;
			this.numUpDownPreset.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.numUpDownPreset.Location = new System.Drawing.Point(118, 0);
			this.numUpDownPreset.Maximum = new decimal(new int[] { 10, 0, 0, 0 });
			this.numUpDownPreset.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
			this.numUpDownPreset.Name = "numUpDownPreset";
			this.numUpDownPreset.ReadOnly = true;
			this.numUpDownPreset.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.numUpDownPreset.Size = new System.Drawing.Size(40, 20);
			this.numUpDownPreset.TabIndex = 8;
			this.numUpDownPreset.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			this.toolTipVideoCtrl.SetToolTip(this.numUpDownPreset, "Preset Position");
			this.numUpDownPreset.Value = new decimal(new int[] { 1, 0, 0, 0 });
			// 
			// btnGoToPreset
			// 
			this.btnGoToPreset.BackColor = System.Drawing.Color.Transparent;
			this.btnGoToPreset.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnGoToPreset.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnGoToPreset.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnGoToPreset.ForeColor = System.Drawing.Color.White;
			this.btnGoToPreset.Location = new System.Drawing.Point(242, 0);
			this.btnGoToPreset.Name = "btnGoToPreset";
			this.btnGoToPreset.Size = new System.Drawing.Size(33, 20);
			this.btnGoToPreset.TabIndex = 9;
			this.btnGoToPreset.Text = "Go";
			this.toolTipVideoCtrl.SetToolTip(this.btnGoToPreset, "Go To Preset");
			this.btnGoToPreset.UseVisualStyleBackColor = false;
			this.btnGoToPreset.MouseLeave += new System.EventHandler(this.btnGo_MouseLeave);
			this.btnGoToPreset.Click += new System.EventHandler(this.btnGo_Click);
			// 
			// btnSetPreset
			// 
			this.btnSetPreset.BackColor = System.Drawing.Color.Transparent;
			this.btnSetPreset.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnSetPreset.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnSetPreset.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnSetPreset.ForeColor = System.Drawing.Color.White;
			this.btnSetPreset.Location = new System.Drawing.Point(275, 0);
			this.btnSetPreset.Name = "btnSetPreset";
			this.btnSetPreset.Size = new System.Drawing.Size(33, 20);
			this.btnSetPreset.TabIndex = 21;
			this.btnSetPreset.Text = "Set";
			this.btnSetPreset.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.toolTipVideoCtrl.SetToolTip(this.btnSetPreset, "Set Digital Preset");
			this.btnSetPreset.UseVisualStyleBackColor = false;
			this.btnSetPreset.Visible = false;
			this.btnSetPreset.Click += new System.EventHandler(this.btnSetPreset_Click);
			// 
			// btnMoveUp
			// 
			this.btnMoveUp.BackColor = System.Drawing.Color.Transparent;
			this.btnMoveUp.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnMoveUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnMoveUp.ForeColor = System.Drawing.Color.Transparent;
			this.btnMoveUp.Image = ((System.Drawing.Image)(resources.GetObject("btnMoveUp.Image")));
			this.btnMoveUp.Location = new System.Drawing.Point(308, 0);
			this.btnMoveUp.Name = "btnMoveUp";
			this.btnMoveUp.Size = new System.Drawing.Size(16, 20);
			this.btnMoveUp.TabIndex = 5;
			this.btnMoveUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.toolTipVideoCtrl.SetToolTip(this.btnMoveUp, "Move Up");
			this.btnMoveUp.UseVisualStyleBackColor = false;
			this.btnMoveUp.MouseLeave += new System.EventHandler(this.btnMoveUp_MouseLeave);
			this.btnMoveUp.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnMoveUp_MouseDown);
			this.btnMoveUp.MouseUp += new System.Windows.Forms.MouseEventHandler(this.PTZButton_MouseUp);
			// 
			// btnMoveDown
			// 
			this.btnMoveDown.BackColor = System.Drawing.Color.Transparent;
			this.btnMoveDown.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnMoveDown.ForeColor = System.Drawing.Color.Transparent;
			this.btnMoveDown.Image = ((System.Drawing.Image)(resources.GetObject("btnMoveDown.Image")));
			this.btnMoveDown.Location = new System.Drawing.Point(324, 0);
			this.btnMoveDown.Name = "btnMoveDown";
			this.btnMoveDown.Size = new System.Drawing.Size(16, 20);
			this.btnMoveDown.TabIndex = 3;
			this.toolTipVideoCtrl.SetToolTip(this.btnMoveDown, "Move Down");
			this.btnMoveDown.UseVisualStyleBackColor = false;
			this.btnMoveDown.MouseLeave += new System.EventHandler(this.btnMoveDown_MouseLeave);
			this.btnMoveDown.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnMoveDown_MouseDown);
			this.btnMoveDown.MouseUp += new System.Windows.Forms.MouseEventHandler(this.PTZButton_MouseUp);
			// 
			// btnMoveLeft
			// 
			this.btnMoveLeft.BackColor = System.Drawing.Color.Transparent;
			this.btnMoveLeft.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnMoveLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnMoveLeft.ForeColor = System.Drawing.Color.Transparent;
			this.btnMoveLeft.Image = ((System.Drawing.Image)(resources.GetObject("btnMoveLeft.Image")));
			this.btnMoveLeft.Location = new System.Drawing.Point(340, 0);
			this.btnMoveLeft.Name = "btnMoveLeft";
			this.btnMoveLeft.Size = new System.Drawing.Size(16, 20);
			this.btnMoveLeft.TabIndex = 1;
			this.toolTipVideoCtrl.SetToolTip(this.btnMoveLeft, "Move Left");
			this.btnMoveLeft.UseVisualStyleBackColor = false;
			this.btnMoveLeft.MouseLeave += new System.EventHandler(this.btnMoveLeft_MouseLeave);
			this.btnMoveLeft.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnMoveLeft_MouseDown);
			this.btnMoveLeft.MouseUp += new System.Windows.Forms.MouseEventHandler(this.PTZButton_MouseUp);
			// 
			// btnMoveRight
			// 
			this.btnMoveRight.BackColor = System.Drawing.Color.Transparent;
			this.btnMoveRight.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnMoveRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnMoveRight.ForeColor = System.Drawing.Color.Transparent;
			this.btnMoveRight.Image = ((System.Drawing.Image)(resources.GetObject("btnMoveRight.Image")));
			this.btnMoveRight.Location = new System.Drawing.Point(356, 0);
			this.btnMoveRight.Name = "btnMoveRight";
			this.btnMoveRight.Size = new System.Drawing.Size(16, 20);
			this.btnMoveRight.TabIndex = 2;
			this.toolTipVideoCtrl.SetToolTip(this.btnMoveRight, "Move Right");
			this.btnMoveRight.UseVisualStyleBackColor = false;
			this.btnMoveRight.MouseLeave += new System.EventHandler(this.btnMoveRight_MouseLeave);
			this.btnMoveRight.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnMoveRight_MouseDown);
			this.btnMoveRight.MouseUp += new System.Windows.Forms.MouseEventHandler(this.PTZButton_MouseUp);
			// 
			// btnZoomIn
			// 
			this.btnZoomIn.BackColor = System.Drawing.Color.Transparent;
			this.btnZoomIn.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnZoomIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnZoomIn.ForeColor = System.Drawing.Color.Transparent;
			this.btnZoomIn.Image = ((System.Drawing.Image)(resources.GetObject("btnZoomIn.Image")));
			this.btnZoomIn.Location = new System.Drawing.Point(372, 0);
			this.btnZoomIn.Name = "btnZoomIn";
			this.btnZoomIn.Size = new System.Drawing.Size(16, 20);
			this.btnZoomIn.TabIndex = 4;
			this.toolTipVideoCtrl.SetToolTip(this.btnZoomIn, "Zoom In");
			this.btnZoomIn.UseVisualStyleBackColor = false;
			this.btnZoomIn.MouseLeave += new System.EventHandler(this.btnZoomIn_MouseLeave);
			this.btnZoomIn.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnZoomIn_MouseDown);
			this.btnZoomIn.MouseUp += new System.Windows.Forms.MouseEventHandler(this.PTZButton_MouseUp);
			// 
			// btnZoomOut
			// 
			this.btnZoomOut.BackColor = System.Drawing.Color.Transparent;
			this.btnZoomOut.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btnZoomOut.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnZoomOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnZoomOut.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnZoomOut.ForeColor = System.Drawing.Color.Transparent;
			this.btnZoomOut.Image = ((System.Drawing.Image)(resources.GetObject("btnZoomOut.Image")));
			this.btnZoomOut.Location = new System.Drawing.Point(388, 0);
			this.btnZoomOut.Name = "btnZoomOut";
			this.btnZoomOut.Size = new System.Drawing.Size(16, 20);
			this.btnZoomOut.TabIndex = 5;
			this.toolTipVideoCtrl.SetToolTip(this.btnZoomOut, "Zoom Out");
			this.btnZoomOut.UseVisualStyleBackColor = false;
			this.btnZoomOut.MouseLeave += new System.EventHandler(this.btnZoomOut_MouseLeave);
			this.btnZoomOut.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnZoomOut_MouseDown);
			this.btnZoomOut.MouseUp += new System.Windows.Forms.MouseEventHandler(this.PTZButton_MouseUp);
			// 
			// imgListColors
			// 
			this.imgListColors.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListColors.ImageStream")));
			this.imgListColors.TransparentColor = System.Drawing.Color.Transparent;
			this.imgListColors.Images.SetKeyName(0, "");
			this.imgListColors.Images.SetKeyName(1, "");
			// 
			// panelPBToolBar
			// 
			this.panelPBToolBar.BackColor = System.Drawing.Color.Transparent;
			this.panelPBToolBar.BackgroundImage = global::BelmeTra.Properties.Resources.gradient_black1;
			this.panelPBToolBar.Controls.Add(this.panelISOControl);
			this.panelPBToolBar.Controls.Add(this.panelTop);
			this.panelPBToolBar.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelPBToolBar.Location = new System.Drawing.Point(0, 0);
			this.panelPBToolBar.Name = "panelPBToolBar";
			this.panelPBToolBar.Size = new System.Drawing.Size(404, 66);
			this.panelPBToolBar.TabIndex = 13;
			this.panelPBToolBar.Visible = false;
			// 
			// panelISOControl
			// 
			this.panelISOControl.BackColor = System.Drawing.Color.Transparent;
			this.panelISOControl.Controls.Add(this.grpBoxExportISO);
			this.panelISOControl.Controls.Add(this.btnHide);
			this.panelISOControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelISOControl.Location = new System.Drawing.Point(0, 20);
			this.panelISOControl.Name = "panelISOControl";
			this.panelISOControl.Size = new System.Drawing.Size(404, 46);
			this.panelISOControl.TabIndex = 2;
			// 
			// grpBoxExportISO
			// 
			this.grpBoxExportISO.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.grpBoxExportISO.Controls.Add(this.btnGo);
			this.grpBoxExportISO.Controls.Add(this.lblColon);
			this.grpBoxExportISO.Controls.Add(this.cmbMinIso);
			this.grpBoxExportISO.Controls.Add(this.cmbHourIso);
			this.grpBoxExportISO.Controls.Add(this.lblStartAt);
			this.grpBoxExportISO.Controls.Add(this.cmMinIso);
			this.grpBoxExportISO.Controls.Add(this.lblExport);
			this.grpBoxExportISO.Location = new System.Drawing.Point(108, -4);
			this.grpBoxExportISO.Name = "grpBoxExportISO";
			this.grpBoxExportISO.Size = new System.Drawing.Size(280, 48);
			this.grpBoxExportISO.TabIndex = 24;
			this.grpBoxExportISO.TabStop = false;
			// 
			// btnGo
			// 
			this.btnGo.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnGo.BackColor = System.Drawing.Color.Transparent;
			this.btnGo.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnGo.ForeColor = System.Drawing.Color.White;
			this.btnGo.Location = new System.Drawing.Point(254, 24);
			this.btnGo.Name = "btnGo";
			this.btnGo.Size = new System.Drawing.Size(29, 19);
			this.btnGo.TabIndex = 6;
			this.btnGo.Text = "Go";
			this.btnGo.UseVisualStyleBackColor = false;
			this.btnGo.Click += new System.EventHandler(this.btnGo_Click_1);
			// 
			// lblColon
			// 
			this.lblColon.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.lblColon.BackColor = System.Drawing.Color.Transparent;
			this.lblColon.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblColon.ForeColor = System.Drawing.Color.White;
			this.lblColon.Location = new System.Drawing.Point(204, 25);
			this.lblColon.Name = "lblColon";
			this.lblColon.Size = new System.Drawing.Size(8, 16);
			this.lblColon.TabIndex = 22;
			this.lblColon.Text = ":";
			// 
			// cmbMinIso
			// 
			this.cmbMinIso.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.cmbMinIso.BackColor = System.Drawing.Color.White;
			this.cmbMinIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbMinIso.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cmbMinIso.Items.AddRange(new object[] {
            "00", "01", "02", "03", "04", "05", "06", "07", "08", "09",
            "10", "11", "12", "13", "14", "15", "16", "17", "18", "19",
            "20", "21", "22", "23", "24", "25", "26", "27", "28", "29",
            "30", "31", "32", "33", "34", "35", "36", "37", "38", "39",
            "40", "41", "42", "43", "44", "45", "46", "47", "48", "49",
            "50", "51", "52", "53", "54", "55", "56", "57", "58", "59"});
			this.cmbMinIso.Location = new System.Drawing.Point(212, 24);
			this.cmbMinIso.Name = "cmbMinIso";
			this.cmbMinIso.Size = new System.Drawing.Size(40, 22);
			this.cmbMinIso.TabIndex = 5;
			// 
			// cmbHourIso
			// 
			this.cmbHourIso.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.cmbHourIso.BackColor = System.Drawing.Color.White;
			this.cmbHourIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbHourIso.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cmbHourIso.Items.AddRange(new object[] {
            "00", "01", "02", "03", "04", "05", "06", "07", "08", "09",
            "10", "11", "12", "13", "14", "15", "16", "17", "18", "19",
            "20", "21", "22", "23"});
			this.cmbHourIso.Location = new System.Drawing.Point(164, 24);
			this.cmbHourIso.Name = "cmbHourIso";
			this.cmbHourIso.Size = new System.Drawing.Size(40, 22);
			this.cmbHourIso.TabIndex = 4;
			// 
			// lblStartAt
			// 
			this.lblStartAt.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.lblStartAt.BackColor = System.Drawing.Color.Transparent;
			this.lblStartAt.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblStartAt.ForeColor = System.Drawing.Color.White;
			this.lblStartAt.Location = new System.Drawing.Point(64, 27);
			this.lblStartAt.Name = "lblStartAt";
			this.lblStartAt.Size = new System.Drawing.Size(96, 16);
			this.lblStartAt.TabIndex = 19;
			this.lblStartAt.Text = "From: ";
			// 
			// cmMinIso
			// 
			this.cmMinIso.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.cmMinIso.BackColor = System.Drawing.Color.White;
			this.cmMinIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmMinIso.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cmMinIso.Items.AddRange(new object[] {
            " 1 min",
            " 2 min",
            " 3 min ",
            " 4 min",
            " 5 min",
            "10 min",
            "15 min",
            "20 min",
            "30 min",
            "45 min",
            "60 min",
            "75 min",
            "90 min",
            "120 min"});
			this.cmMinIso.Location = new System.Drawing.Point(4, 24);
			this.cmMinIso.Name = "cmMinIso";
			this.cmMinIso.Size = new System.Drawing.Size(56, 22);
			this.cmMinIso.TabIndex = 3;
			// 
			// lblExport
			// 
			this.lblExport.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.lblExport.BackColor = System.Drawing.Color.Transparent;
			this.lblExport.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblExport.ForeColor = System.Drawing.Color.White;
			this.lblExport.Location = new System.Drawing.Point(76, 8);
			this.lblExport.Name = "lblExport";
			this.lblExport.Size = new System.Drawing.Size(144, 16);
			this.lblExport.TabIndex = 9;
			this.lblExport.Text = "Export to ISO Image";
			// 
			// btnHide
			// 
			this.btnHide.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnHide.BackColor = System.Drawing.Color.Transparent;
			this.btnHide.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnHide.ForeColor = System.Drawing.Color.White;
			this.btnHide.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnHide.Location = new System.Drawing.Point(388, 4);
			this.btnHide.Name = "btnHide";
			this.btnHide.Size = new System.Drawing.Size(16, 16);
			this.btnHide.TabIndex = 28;
			this.btnHide.Text = "x";
			this.btnHide.UseVisualStyleBackColor = false;
			this.btnHide.Click += new System.EventHandler(this.btnHide_Click);
			// 
			// panelTop
			// 
			this.panelTop.BackColor = System.Drawing.Color.Transparent;
			this.panelTop.Controls.Add(this.panelSearch);
			this.panelTop.Controls.Add(this.panelPlayControls);
			this.panelTop.Controls.Add(this.btnStop);
			this.panelTop.Controls.Add(this.btnPBPrint);
			this.panelTop.Controls.Add(this.btnLiveVideo);
			this.panelTop.Controls.Add(this.btnSync);
			this.panelTop.Controls.Add(this.btnViewSnapShots);
			this.panelTop.Controls.Add(this.btnISO);
			this.panelTop.Controls.Add(this.btnToggle);
			this.panelTop.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelTop.ForeColor = System.Drawing.Color.Transparent;
			this.panelTop.Location = new System.Drawing.Point(0, 0);
			this.panelTop.Name = "panelTop";
			this.panelTop.Size = new System.Drawing.Size(404, 20);
			this.panelTop.TabIndex = 0;
			// 
			// panelSearch
			// 
			this.panelSearch.Controls.Add(this.cmbMin);
			this.panelSearch.Controls.Add(this.dtTimePickStartDate);
			this.panelSearch.Controls.Add(this.cmbHour);
			this.panelSearch.Controls.Add(this.lblColon1);
			this.panelSearch.Controls.Add(this.btnSearch);
			this.panelSearch.Dock = System.Windows.Forms.DockStyle.Right;
			this.panelSearch.Location = new System.Drawing.Point(4, 0);
			this.panelSearch.Name = "panelSearch";
			this.panelSearch.Size = new System.Drawing.Size(174, 20);
			this.panelSearch.TabIndex = 7;
			this.panelSearch.Visible = false;
			// 
			// cmbMin
			// 
			this.cmbMin.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.cmbMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbMin.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cmbMin.Items.AddRange(new object[] {
            "00", "01", "02", "03", "04", "05", "06", "07", "08", "09",
            "10", "11", "12", "13", "14", "15", "16", "17", "18", "19",
            "20", "21", "22", "23", "24", "25", "26", "27", "28", "29",
            "30", "31", "32", "33", "34", "35", "36", "37", "38", "39",
            "40", "41", "42", "43", "44", "45", "46", "47", "48", "49",
            "50", "51", "52", "53", "54", "55", "56", "57", "58", "59"});
			this.cmbMin.Location = new System.Drawing.Point(122, 0);
			this.cmbMin.Name = "cmbMin";
			this.cmbMin.Size = new System.Drawing.Size(36, 22);
			this.cmbMin.TabIndex = 2;
			// 
			// dtTimePickStartDate
			// 
			this.dtTimePickStartDate.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.dtTimePickStartDate.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.dtTimePickStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtTimePickStartDate.Location = new System.Drawing.Point(3, 0);
			this.dtTimePickStartDate.Name = "dtTimePickStartDate";
			this.dtTimePickStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.dtTimePickStartDate.Size = new System.Drawing.Size(77, 20);
			this.dtTimePickStartDate.TabIndex = 0;
			// 
			// cmbHour
			// 
			this.cmbHour.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.cmbHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbHour.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cmbHour.Items.AddRange(new object[] {
            "00", "01", "02", "03", "04", "05", "06", "07", "08", "09",
            "10", "11", "12", "13", "14", "15", "16", "17", "18", "19",
            "20", "21", "22", "23"});
			this.cmbHour.Location = new System.Drawing.Point(81, 0);
			this.cmbHour.Name = "cmbHour";
			this.cmbHour.Size = new System.Drawing.Size(36, 22);
			this.cmbHour.TabIndex = 1;
			// 
			// lblColon1
			// 
			this.lblColon1.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.lblColon1.BackColor = System.Drawing.Color.Transparent;
			this.lblColon1.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblColon1.ForeColor = System.Drawing.Color.White;
			this.lblColon1.Location = new System.Drawing.Point(116, 0);
			this.lblColon1.Name = "lblColon1";
			this.lblColon1.Size = new System.Drawing.Size(8, 16);
			this.lblColon1.TabIndex = 14;
			this.lblColon1.Text = ":";
			// 
			// btnSearch
			// 
			this.btnSearch.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnSearch.BackColor = System.Drawing.Color.Transparent;
			this.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnSearch.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnSearch.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnSearch.Image = ((System.Drawing.Image)(resources.GetObject("btnSearch.Image")));
			this.btnSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.btnSearch.Location = new System.Drawing.Point(155, 0);
			this.btnSearch.Name = "btnSearch";
			this.btnSearch.Size = new System.Drawing.Size(20, 20);
			this.btnSearch.TabIndex = 3;
			this.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnSearch.UseVisualStyleBackColor = false;
			// 
			// panelPlayControls
			// 
			this.panelPlayControls.BackColor = System.Drawing.Color.Transparent;
			this.panelPlayControls.Controls.Add(this.btnPlay);
			this.panelPlayControls.Controls.Add(this.cmbSpeed);
			this.panelPlayControls.Controls.Add(this.btnReverse);
			this.panelPlayControls.Controls.Add(this.btnPause);
			this.panelPlayControls.Controls.Add(this.btnForward);
			this.panelPlayControls.Dock = System.Windows.Forms.DockStyle.Right;
			this.panelPlayControls.Location = new System.Drawing.Point(178, 0);
			this.panelPlayControls.Name = "panelPlayControls";
			this.panelPlayControls.Size = new System.Drawing.Size(112, 20);
			this.panelPlayControls.TabIndex = 7;
			// 
			// btnPlay
			// 
			this.btnPlay.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnPlay.Enabled = false;
			this.btnPlay.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnPlay.Image = ((System.Drawing.Image)(resources.GetObject("btnPlay.Image")));
			this.btnPlay.Location = new System.Drawing.Point(0, 0);
			this.btnPlay.Name = "btnPlay";
			this.btnPlay.Size = new System.Drawing.Size(16, 20);
			this.btnPlay.TabIndex = 4;
			this.btnPlay.Click += new System.EventHandler(this.btnPlay_Click);
			// 
			// cmbSpeed
			// 
			this.cmbSpeed.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.cmbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbSpeed.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cmbSpeed.Items.AddRange(new object[] {
            ".5 X",
            "1 X",
            "2 X",
            "3 X",
            "4 X"});
			this.cmbSpeed.Location = new System.Drawing.Point(64, 0);
			this.cmbSpeed.Name = "cmbSpeed";
			this.cmbSpeed.Size = new System.Drawing.Size(48, 22);
			this.cmbSpeed.TabIndex = 17;
			this.cmbSpeed.SelectedIndexChanged += new System.EventHandler(this.cmbSpeed_SelectedIndexChanged);
			this.cmbSpeed.MouseDown += new System.Windows.Forms.MouseEventHandler(this.cmbSpeed_MouseDown);
			// 
			// btnReverse
			// 
			this.btnReverse.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnReverse.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnReverse.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnReverse.Image = ((System.Drawing.Image)(resources.GetObject("btnReverse.Image")));
			this.btnReverse.Location = new System.Drawing.Point(32, 0);
			this.btnReverse.Name = "btnReverse";
			this.btnReverse.Size = new System.Drawing.Size(16, 20);
			this.btnReverse.TabIndex = 15;
			this.btnReverse.Click += new System.EventHandler(this.btnReverse_Click);
			// 
			// btnPause
			// 
			this.btnPause.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnPause.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnPause.Image = ((System.Drawing.Image)(resources.GetObject("btnPause.Image")));
			this.btnPause.Location = new System.Drawing.Point(16, 0);
			this.btnPause.Name = "btnPause";
			this.btnPause.Size = new System.Drawing.Size(16, 20);
			this.btnPause.TabIndex = 5;
			this.btnPause.Click += new System.EventHandler(this.btnPause_Click);
			// 
			// btnForward
			// 
			this.btnForward.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnForward.Enabled = false;
			this.btnForward.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnForward.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnForward.Image = ((System.Drawing.Image)(resources.GetObject("btnForward.Image")));
			this.btnForward.Location = new System.Drawing.Point(48, 0);
			this.btnForward.Name = "btnForward";
			this.btnForward.Size = new System.Drawing.Size(16, 20);
			this.btnForward.TabIndex = 16;
			this.btnForward.Click += new System.EventHandler(this.btnForward_Click);
			// 
			// btnStop
			// 
			this.btnStop.BackColor = System.Drawing.Color.Transparent;
			this.btnStop.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btnStop.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnStop.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnStop.ForeColor = System.Drawing.Color.Transparent;
			this.btnStop.Image = ((System.Drawing.Image)(resources.GetObject("btnStop.Image")));
			this.btnStop.Location = new System.Drawing.Point(290, 0);
			this.btnStop.Name = "btnStop";
			this.btnStop.Size = new System.Drawing.Size(16, 20);
			this.btnStop.TabIndex = 6;
			this.btnStop.UseVisualStyleBackColor = false;
			this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
			// 
			// btnPBPrint
			// 
			this.btnPBPrint.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnPBPrint.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnPBPrint.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnPBPrint.ForeColor = System.Drawing.Color.White;
			this.btnPBPrint.Image = ((System.Drawing.Image)(resources.GetObject("btnPBPrint.Image")));
			this.btnPBPrint.Location = new System.Drawing.Point(306, 0);
			this.btnPBPrint.Name = "btnPBPrint";
			this.btnPBPrint.Size = new System.Drawing.Size(16, 20);
			this.btnPBPrint.TabIndex = 24;
			this.btnPBPrint.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnPrint_MouseDown);
			// 
			// btnLiveVideo
			// 
			this.btnLiveVideo.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnLiveVideo.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnLiveVideo.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnLiveVideo.ForeColor = System.Drawing.Color.White;
			this.btnLiveVideo.Location = new System.Drawing.Point(322, 0);
			this.btnLiveVideo.Name = "btnLiveVideo";
			this.btnLiveVideo.Size = new System.Drawing.Size(16, 20);
			this.btnLiveVideo.TabIndex = 19;
			this.btnLiveVideo.Text = "L";
			this.btnLiveVideo.Visible = false;
			// 
			// btnSync
			// 
			this.btnSync.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnSync.Enabled = false;
			this.btnSync.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnSync.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnSync.ForeColor = System.Drawing.Color.White;
			this.btnSync.Location = new System.Drawing.Point(338, 0);
			this.btnSync.Name = "btnSync";
			this.btnSync.Size = new System.Drawing.Size(16, 20);
			this.btnSync.TabIndex = 18;
			this.btnSync.Text = "S";
			this.btnSync.Visible = false;
			// 
			// btnViewSnapShots
			// 
			this.btnViewSnapShots.BackColor = System.Drawing.Color.Transparent;
			this.btnViewSnapShots.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnViewSnapShots.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnViewSnapShots.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnViewSnapShots.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnViewSnapShots.Image = ((System.Drawing.Image)(resources.GetObject("btnViewSnapShots.Image")));
			this.btnViewSnapShots.Location = new System.Drawing.Point(354, 0);
			this.btnViewSnapShots.Name = "btnViewSnapShots";
			this.btnViewSnapShots.Size = new System.Drawing.Size(16, 20);
			this.btnViewSnapShots.TabIndex = 2;
			this.btnViewSnapShots.UseVisualStyleBackColor = false;
			this.btnViewSnapShots.Visible = false;
			// 
			// btnISO
			// 
			this.btnISO.BackColor = System.Drawing.Color.Transparent;
			this.btnISO.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnISO.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnISO.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnISO.ForeColor = System.Drawing.Color.White;
			this.btnISO.Image = ((System.Drawing.Image)(resources.GetObject("btnISO.Image")));
			this.btnISO.Location = new System.Drawing.Point(370, 0);
			this.btnISO.Name = "btnISO";
			this.btnISO.Size = new System.Drawing.Size(18, 20);
			this.btnISO.TabIndex = 20;
			this.btnISO.UseVisualStyleBackColor = false;
			this.btnISO.Click += new System.EventHandler(this.btnISO_Click);
			// 
			// btnToggle
			// 
			this.btnToggle.BackColor = System.Drawing.Color.Transparent;
			this.btnToggle.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnToggle.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.btnToggle.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnToggle.ForeColor = System.Drawing.Color.White;
			this.btnToggle.Location = new System.Drawing.Point(388, 0);
			this.btnToggle.Name = "btnToggle";
			this.btnToggle.Size = new System.Drawing.Size(16, 20);
			this.btnToggle.TabIndex = 18;
			this.btnToggle.Text = "T";
			this.btnToggle.UseVisualStyleBackColor = false;
			this.btnToggle.Visible = false;
			// 
			// imgListIcons
			// 
			this.imgListIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListIcons.ImageStream")));
			this.imgListIcons.TransparentColor = System.Drawing.Color.Transparent;
			this.imgListIcons.Images.SetKeyName(0, "");
			this.imgListIcons.Images.SetKeyName(1, "");
			this.imgListIcons.Images.SetKeyName(2, "");
			this.imgListIcons.Images.SetKeyName(3, "");
			this.imgListIcons.Images.SetKeyName(4, "");
			this.imgListIcons.Images.SetKeyName(5, "");
			this.imgListIcons.Images.SetKeyName(6, "");
			this.imgListIcons.Images.SetKeyName(7, "");
			this.imgListIcons.Images.SetKeyName(8, "");
			this.imgListIcons.Images.SetKeyName(9, "");
			this.imgListIcons.Images.SetKeyName(10, "");
			this.imgListIcons.Images.SetKeyName(11, "");
			this.imgListIcons.Images.SetKeyName(12, "");
			this.imgListIcons.Images.SetKeyName(13, "");
			this.imgListIcons.Images.SetKeyName(14, "");
			this.imgListIcons.Images.SetKeyName(15, "");
			// 
			// adMpegCtrl
			// 
			this.adMpegCtrl.AbortPlayback = false;
			this.adMpegCtrl.BackColor = System.Drawing.Color.FromArgb(224, 224, 224);
			this.adMpegCtrl.CameraBrand = null;
			this.adMpegCtrl.CameraName = null;
			this.adMpegCtrl.CamIndex = 0;
			this.adMpegCtrl.CANDISPSEC = false;
			this.adMpegCtrl.ClickEnabled = false;
			this.adMpegCtrl.CURR_DISP_TIME = new System.DateTime(0L);
			this.adMpegCtrl.CURRSPEED = 0;
			this.adMpegCtrl.Cursor = System.Windows.Forms.Cursors.Hand;
			this.adMpegCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.adMpegCtrl.DownsampleWidth = 160;
			this.adMpegCtrl.Encrypted = false;
			this.adMpegCtrl.FIN_DISP_SEC = false;
			this.adMpegCtrl.FishEyeCam = 0;
			this.adMpegCtrl.FishEyePan = 0F;
			this.adMpegCtrl.FishEyeTilt = 0F;
			this.adMpegCtrl.FishEyeViewMode = 1;
			this.adMpegCtrl.FishEyeZoom = 0.5F;
			this.adMpegCtrl.ForeColor = System.Drawing.Color.FromArgb(224, 224, 224);
			this.adMpegCtrl.FORWARD = true;
			this.adMpegCtrl.FPSLimit = 30;
			this.adMpegCtrl.IsDownsample = false;
			this.adMpegCtrl.Location = new System.Drawing.Point(0, 0);
			this.adMpegCtrl.MegaPixelCamera = false;
			this.adMpegCtrl.Name = "adMpegCtrl";
			this.adMpegCtrl.NvrIP = null;
			this.adMpegCtrl.Password = null;
			this.adMpegCtrl.PAUSE = false;
			this.adMpegCtrl.SELECTED = false;
			this.adMpegCtrl.SHOWLIVEVIDEO = false;
			this.adMpegCtrl.ShowNextFrame = false;
			this.adMpegCtrl.ShowNextSecond = false;
			this.adMpegCtrl.SHOWPBCTRLS = false;
			this.adMpegCtrl.Size = new System.Drawing.Size(404, 241);
			this.adMpegCtrl.StatusLblBackColor = System.Drawing.Color.FromArgb(224, 224, 224);
			this.adMpegCtrl.StatusLblBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.adMpegCtrl.SyncPlayback = false;
			this.adMpegCtrl.TabIndex = 11;
			this.adMpegCtrl.THEME = ((short)(1));
			this.adMpegCtrl.UserName = null;
			this.adMpegCtrl.ViewFR = 0;
			this.adMpegCtrl.Visible = false;
			this.adMpegCtrl.ZerverIP = null;
			this.adMpegCtrl.MPEGVideo_MouseDown += new System.EventHandler(this.adMpegCtrl_MPEGVideo_MouseDown);
			this.adMpegCtrl.DigitalPTZChanged += new ADMpegVideo.DigitalPTZChangedHandler(this.adMpegCtrl_DigitalPTZChanged);
			this.adMpegCtrl.FinDisplayingSec += new ADMpegVideo.FinDispSecHandler(this.adMpegCtrl_FinDisplayingSec);
			// 
			// BelmeTra
			// 
			this.BackColor = System.Drawing.Color.FromArgb(224, 224, 224);
			this.Controls.Add(this.panelPTZRecControls);
			this.Controls.Add(this.panelPBToolBar);
			this.Controls.Add(this.adMpegCtrl);
			this.Controls.Add(this.mLblStatus);
			this.Cursor = System.Windows.Forms.Cursors.Hand;
			this.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ForeColor = System.Drawing.SystemColors.ControlText;
			this.Name = "BelmeTra";
			this.Size = new System.Drawing.Size(404, 241);
			this.Load += new System.EventHandler(this.BelmeTra_Load);
			this.MouseLeave += new System.EventHandler(this.BelmeTra_MouseLeave);
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.handleKeyUp);
			this.Resize += new System.EventHandler(this.BelmeTra_Resize);
			this.panelPTZRecControls.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.numUpDownPreset)).EndInit();
			this.panelPBToolBar.ResumeLayout(false);
			this.panelISOControl.ResumeLayout(false);
			this.grpBoxExportISO.ResumeLayout(false);
			this.panelTop.ResumeLayout(false);
			this.panelSearch.ResumeLayout(false);
			this.panelPlayControls.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// On an explicit Dispose the video is stopped first, while the players still exist,
			// and then the pens, fonts, brush, timer and designer components are released; the
			// finalizer path skips all of this and only reaches the base class.
			if (disposing)
			{
				stopVideo();
				if (mPDragRectPen != null)
					mPDragRectPen.Dispose();
				if (mPThumbnailMarkRectPen != null)
					mPThumbnailMarkRectPen.Dispose();
				if (mAlertBrush != null)
					mAlertBrush.Dispose();
				if (mAlertFont != null)
					mAlertFont.Dispose();
				if (mPrintFont != null)
					mPrintFont.Dispose();
				if (mDoDispVideoBMPBytes != null)
					mDoDispVideoBMPBytes = null;
				// Disposing the System.Timers.Timer stops any further Elapsed callbacks into the
				// PTZ controller.
				if (TimerPTZ != null)
					TimerPTZ.Dispose();
				if (components != null)
					components.Dispose();
			}
			// The base class disposes the child controls, the players among them.
			base.Dispose(disposing);
		}
        #endregion
        #region livevideo and pb/search and open-file functions
        /// <summary>
        /// Plays the video based on the PlayerMode set through property either live or recording
        /// Recording search parameters need to be set prior to playing the selected recordings
        /// </summary>
        //Made synchronized method to ensure only a single thread can enter into here at anytime
        //in heavy playback or live video scenarios in playview where the operator could click and preempt another playback/live video
        [MethodImpl (MethodImplOptions.Synchronized)]
		public void playVideo(PlayerMode Mode)
		{
            // The Synchronized attribute locks on this instance, the same lock that openFile and
            // stopVideo take. The lock is reentrant, so the stopVideo call below runs inside it.
            try
            {
                //Stop the video if the previous one is already running
                if (mbWasPreviouslyStarted)
                    stopVideo();

                // Stored before branching so stopVideo, the toolbar code and the event handlers
                // see the new mode. Modes other than Live, RecVideo and FromFile, such as
                // FromPlaylist, do nothing more here.
                CurrPlayerMode = Mode;
                //live
                if (Mode.Equals(PlayerMode.Live))
                {
                    // ACC live needs its ActiveX configured once and MPEG needs no preparation;
                    // any other codec returns without starting a thread.
                    if (CurrVideoCodec.Equals(VideoCodec.ACC))
                    {
                        if (ACCLiveCtrlInitialized.Equals(false))
                            this.initACCLiveVideoControl();
                    }
                    else if (!CurrVideoCodec.Equals(VideoCodec.MPEG))
                        return;

                    // The probe, the URL request and the status updates in playLiveVideoThread
                    // block, so they run off the UI thread; playVideo returns as soon as the
                    // thread starts.
                    mTPlayLiveVideoThread = new Thread(new System.Threading.ThreadStart(playLiveVideoThread));
                    mTPlayLiveVideoThread.IsBackground = true;
                    mTPlayLiveVideoThread.Start();
                }//playback or search
                else if (Mode.Equals(PlayerMode.RecVideo))
                {
                    // CompareTo returns less than 1 unless the end is strictly later, so equal
                    // times are rejected as well: a start and end both at 10:00 give 0 and the
                    // message.
                    if (Playback_EndTime.CompareTo(Playback_StartTime) < 1)
                    {
                        showStatus("Playback Start time should be less than the Playback End time: " + Playback_EndTime.ToString());
                        return;
                    }
                    // Recorded playback shows the playback toolbar only when the host turned
                    // toolbars on; the PTZ panel is always hidden.
                    if (mbShowToolbar)
                    {
                        panelPTZRecControls.Visible = false;
                        panelPBToolBar.Visible = true;
                    }
                    else
                    {
                        panelPTZRecControls.Visible = false;
                        panelPBToolBar.Visible = false;
                    }

                    // Marked as started before the player call, so the next playVideo or openFile
                    // stops this playback first.
                    mbWasPreviouslyStarted = true;
                    switch (this.CurrVideoCodec)
                    {
                        case VideoCodec.MPEG:
                            adMpegCtrl.showVideo(CurrPlayerMode, 
                                "",
                                null,
                                Playback_StartTime, 
                                Playback_EndTime,
                                Playback_RecDest,
                                mNvrNameStr);    
                            break;
                        case VideoCodec.ACC:
                            ACCPlaybackCtrl.BringToFront();
                            // DownloadInit is called first with the same arguments. When it
                            // returns false the user is asked to try again, and the method returns
                            // with the status label still showing.
                            if (ACCPlaybackCtrl.DownloadInit(
                                NVRIP, CamIndex.ToString(), CameraName, mNvrNameStr,
                                "", "",
                                Playback_RecDest, UserName,	Password,
                                "", Playback_StartTime, Playback_EndTime))
                            {
                                // The playback toolbar is hidden during ACC playback;
                                // showToolBarButtons below sets it again from mbShowToolbar.
                                panelPBToolBar.Visible = false;
                                ACCPlaybackCtrl.DownloadAndStartPlayback(
                                    NVRIP, CamIndex.ToString(), CameraName, mNvrNameStr,
                                    "", "",
                                    Playback_RecDest, UserName, Password,
                                    "", Playback_StartTime, Playback_EndTime);
                            }
                            else
                            {
                                showStatus("Stopping previous download...Please try again momentarily");
                                return;
                            }
                            //Mpt-439 - in Playback more only fastforward and fastbackward is supported
                            showToolBarButtons(mbShowToolbar, false, false, false, false,
                                false, mbShowPTZbuttons, false);
                            break;
                    }
                    // Clears any earlier error text; the ACC failure path above returns before
                    // this line.
                    showStatus("", false);
                }//open file
                else if (Mode.Equals(PlayerMode.FromFile))
                {
                    switch (CurrVideoCodec)
                    {
                        case VideoCodec.MPEG:
                            // File playback uses the name stored by openFile, which must have
                            // succeeded first; the time and destination arguments are whatever the
                            // last search set.
                            adMpegCtrl.showVideo(CurrPlayerMode, mstrFileName, null,
                                Playback_StartTime, Playback_EndTime,
                                Playback_RecDest, mNvrNameStr);
                            break;
                        case VideoCodec.ACC:
                            // The ACC wrapper is resized to its current bounds before it opens the
                            // file.
                            ACCPlaybackCtrl.ResizeComponents();
                            ACCPlaybackCtrl.StartPlayFile(mstrFileName);
                            break;
                    }
                }
            }
            catch (ThreadAbortException)
            {
                //thread abort for live video cleanly
            }
        }

        /// <summary>
        //Live video thread supporting mpeg and acc live video
        /// </summary>
        private void playLiveVideoThread()
        {
            // Stays empty if the CGI request throws. An empty string doesn't start with "FAILURE"
            // and splits into one element, so Str[1] throws IndexOutOfRange and the user sees the
            // Unauthorized message.
            string ConnStr = "";
            // Also passed to the ACC player as the port; only the fallback branch below changes it
            // to the camera's own port.
            int iPort = 5554;//RTSP Port Number
            try
            {
                // Needs an NVR address and a finished init; otherwise one of the two messages at
                // the end is shown.
                if (NVRIP != null && NVRIP.Length > 0 && mbIsInitialized == true)
                {
                    showStatus("Checking Connectivity...", true);

                    //Check if there is IP connectivity
                    if (checkRTSPConnection(NVRIP, CamIndex) == true)
                    {
                        try //getting the link
                        {
                            //reset to zero whenever connection is intact
                            RetryAttemptCount = 0;
                            showStatus("Authorizing...", true);
                            mCGIctrl.TIMEOUT = TIMEOUT5SEC;
                            ConnStr = mCGIctrl.getLiveViewRTSP_URL(CamIndex);
                        }
                        catch (Exception ecgi)
                        {CommonLib.logError(ModuleName, "playVideo", ecgi);}
                        // A reply beginning with "FAILURE" goes to the fallback URL below; any
                        // other reply is trimmed, lower-cased and checked for "not authorized".
                        if (ConnStr.StartsWith("FAILURE") == false)
                        {
                            //trident - authorization
                            if (ConnStr.Trim().ToLower().Contains("not authorized"))
                            {
                                showStatus("Error displaying " + CurrVideoCodec.ToString() + 
                                    " Live Video: Unauthorized", true);
                                return;
                            }
                            else
                            {//get the string spit at ":"
                                string[] Str = splitString(ConnStr, ":");
                                
                                //trap the exceptions thrown by invalid array sizes or format
                                Exception ex = null;
                                try
                                {
                                    ConnStr = Str[1].Trim() + ":" + Str[2] + ":" + Str[3];
                                }
                                catch (System.NullReferenceException nre)
                                { ex = nre; }
                                catch (System.IndexOutOfRangeException ire)
                                { ex = ire; }
                                catch (System.ArgumentOutOfRangeException are)
                                { ex = are; }
                                catch (Exception e)
                                { ex = e; }
                                // A failed rebuild is logged and shown as Unauthorized; like the
                                // other Unauthorized returns, it skips the toolbar reset at the
                                // end.
                                if (ex != null)
                                {
                                    CommonLib.logError(ModuleName, "playLiveVideoThread", ex);
                                    showStatus("Error displaying " + CurrVideoCodec.ToString() + " Live Video: Unauthorized", true);
                                    
                                    return;
                                }
                            }
                        }
                        else
                        {
                            if (ConnStr.Contains("401").Equals(false))
                            {
                                iPort = 5554 + CamIndex;
                                int intCam = CamIndex;
                                ConnStr = "rtsp://" + NVRIP + ":" + iPort + "/camera" + intCam + ".sdp";
                            }
                            else
                            {
                                showStatus("Error displaying " + CurrVideoCodec.ToString() +
                                " Live Video: Unauthorized", true);
                                return;
                            }
                        }

                        bRetryLimitReached = false;
                        // The buttons and the ACC ActiveX control belong to the UI thread, so the
                        // stream is started there, as showStatus does, while this thread waits.
                        MethodInvoker startStream = delegate
                        {
                            btnPrint.Enabled = true;//since it will be disabled during previous stop
                            // Marks the control as playing, so a later playVideo or openFile calls
                            // stopVideo first.
                            mbWasPreviouslyStarted = true;
                            showStatus("Connecting...", true);

                            // The delegate reads ConnStr and iPort when Invoke runs it, after both
                            // hold their final values.
                            switch (CurrVideoCodec)
                            {
                                case VideoCodec.MPEG:
                                    adMpegCtrl.playLiveVideo(ConnStr);
                                    break;
                                case VideoCodec.ACC:
                                    // The ACC control gets the stream URL, the port and the
                                    // control's current size cast to short; the other numeric
                                    // arguments are fixed values.
                                    ACCLiveVideoCtrl.AddCamera(ConnStr, iPort, 0, 0,
                                        (short)this.ACCLiveVideoCtrl.Width,
                                        (short)this.ACCLiveVideoCtrl.Height, 60,
                                        100, 100);

                                    ACCLiveVideoCtrl.DirectDraw = 0;
                                    ACCLiveVideoCtrl.SetVirtualMonitorText(0, CameraName);
                                    // ACC live video shows on a black background; stopVideo turns
                                    // it back to light gray.
                                    this.BackColor = Color.Black;
                                    break;
                            }
                            showStatus("", false);
                        };
                        // Invoke blocks this thread until the delegate finishes on the UI thread,
                        // so the toolbar reset below runs only after the stream has started.
                        if (InvokeRequired)
                            Invoke(startStream);
                        else
                            startStream();
                    }
                    else
                        showStatus("Error displaying " + CurrVideoCodec.ToString() + " Live Video: Cannot connect to port on NVR");
                }
                else if( mbIsInitialized.Equals(false))
                    showStatus("Error displaying " + CurrVideoCodec.ToString() + " Live Video: Initialize the control first");
                else
                    showStatus("Error displaying " + CurrVideoCodec.ToString() + " Live Video: No NVR Set");

                // The toolbar panels are reset, on the UI thread, on every path but the Unauthorized
                // returns above, including the other error paths.
                MethodInvoker resetToolbar = delegate
                {
                    // With toolbars on, live video shows the PTZ panel and hides the playback
                    // toolbar.
                    if (mbShowToolbar)
                    {
                        panelPTZRecControls.Visible = true;
                        panelPBToolBar.Visible = false;
                    }
                    else
                    {
                        panelPTZRecControls.Visible = false;
                        panelPBToolBar.Visible = false;
                    }
                };
                if (InvokeRequired)
                    Invoke(resetToolbar);
                else
                    resetToolbar();
            }
            catch (ThreadAbortException)
            {
                //thread abort for live video cleanly
            }
            catch (Exception ex)
            {
                // Nothing above this thread would catch it, and the process would end.
                CommonLib.logError(ModuleName, "playLiveVideoThread", ex);
            }
        }

        //Set PlaybackSearchParams
        /// <summary>
        /// Call this function prior to calling  playVideo  function in  playback  mode
        /// </summary>
        /// <param name="StartTime">Search Start Time</param>
        /// <param name="EndTime">Search End Time</param>
        /// <param name="RecordingDest">Search Destination - where the search results will be stored</param>
        public bool setSearchParams(DateTime StartTime, DateTime EndTime, string RecordingDest)
        {
            // Live mode ignores this and returns false. The times are stored before the
            // destination is checked, so they stay set even when the call returns false.
            if (!CurrPlayerMode.Equals(PlayerMode.Live) )
            {
                Playback_StartTime = StartTime;
                Playback_EndTime = EndTime;

                //Search From Label
                lblStartAt.Text = "From: " + Playback_StartTime.Date.ToShortDateString();

                // The destination must be an existing directory; null or a missing path keeps the
                // previous destination and asks for one.
                if (RecordingDest != null && Directory.Exists(RecordingDest))//MPT-303 
                {
                    Playback_RecDest = RecordingDest;
                    return true;
                }
                else
                    showStatus("Please specify a Recording Destination");
            }
            return false;
        }
        //Synchronized mode ensures only one instance of the fucntion in any thread context that is entered
        //in a multithreaded scenario
        /// <summary>
        /// Call this function prior to calling  playVideo  function in  playback  mode
        /// </summary>
		/// <param name="strFileName">As the name explains, file name</param>
		[MethodImpl (MethodImplOptions.Synchronized)]
		public bool openFile(string strFileName)
		{
            try
            {
                //Stop the video if the previous one is already running
                if (mbWasPreviouslyStarted)
                    stopVideo();
                // File.Exists returns false for null, empty or inaccessible paths, and all of them
                // take the not-available branch.
                if (File.Exists(strFileName))
                {
                    bRetryLimitReached = false;
                    btnPrint.Enabled = true;//since it will be disabled during previous stop
                    showStatus("", false);
                    // Only stores the name; playVideo in FromFile mode does the playing.
                    mstrFileName = strFileName;
                    return true;
                }
                else
                {
                    // Before init, a missing file is reported only through the return value.
                    if( !mbIsInitialized.Equals(false))
                        showStatus("Error displaying Video: File not available");
                }
            }
            catch (ThreadAbortException)
            {
                return false;
            }
			return false;
		}
		//Synchronized mode ensures only one instance of the fucntion in any thread context that is entered
		//in a multithreaded scenario
        /// <summary>
        /// Stops video - live or recorded playback
        /// </summary>
		[MethodImpl (MethodImplOptions.Synchronized)]
		public void stopVideo()
		{
			try
			{
				// Each codec stops its own player and sends it behind the other controls; the
				// button and panel resets after the switch apply to both.
				switch(CurrVideoCodec)
				{
					case VideoCodec.MPEG:
						adMpegCtrl.stopVideo();
						//turn it to FORWARD = true for next playback
						if(!CurrPlayerMode.Equals(PlayerMode.Live))
						{
							// Recorded playback starts again forward at normal speed next time;
							// CURRSPEED 0 matches the "1 X" entry.
							adMpegCtrl.FORWARD = true;
							adMpegCtrl.CURRSPEED = 0;
						}
						adMpegCtrl.SendToBack();
						break;
					case VideoCodec.ACC:
						if (CurrPlayerMode.Equals(PlayerMode.Live))
						{
							// Undoes the black background that the live thread set for ACC.
							this.BackColor = Color.LightGray;
							if (ACCLiveVideoCtrl != null)
							{
								ACCLiveVideoCtrl.RemoveAllCameras();
                                ACCLiveVideoCtrl.SendToBack();
							}
						}
						else if (ACCPlaybackCtrl != null)
						{
                            // The download is paused before the playback is stopped and cleared.
                            ACCPlaybackCtrl.PauseDownload();
							ACCPlaybackCtrl.StopAndClearPlayback();
                            ACCPlaybackCtrl.SendToBack();
						}
						break;
				}
                //Reset the forward to fwd
				btnForward.Enabled = false;
				// Forward is disabled and reverse enabled because the direction was reset to
				// forward; play is disabled and pause enabled, ready for the next start.
				btnReverse.Enabled = true;

				btnPlay.Enabled = false;
				btnPause.Enabled = true;

				panelPTZRecControls.Visible = false;
				panelPBToolBar.Visible = false;
				// Cleared so the next playVideo or openFile doesn't stop again.
				mbWasPreviouslyStarted = false;

				// Printing stays off until the next start enables it again.
				btnPrint.Enabled = false;
                if (!mMpegReconnectionInProgress)
                    showStatus("Video Stopped", true);
                else
                    showStatus("Stopping, Please Wait...", true);
			}
            catch (Exception e)
            {CommonLib.logError(ModuleName, "StopVideo", e);}
        }
        /// <summary>
        /// Call this only for RESTARTING live video while the video BelmeTra
        /// control is streaming video.
        /// </summary>
        public void RestartLiveVideo()
        {
            // Stops and replays in the current mode, whatever the mode is, on the caller's thread.
            RestartVideoThread();
        }
        #endregion
        
		//digital zooming functions
        /// <summary>
        /// Mouse move event handler - to keep a watch on describing the digital zoom rectangle co-ordinates
        /// for PTZ - digital zoom
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
		private void handleMouseMove(object sender, MouseEventArgs e)
		{
			// Tracks the drag end only for a plain left-button drag with no modifier keys and no
			// fisheye mode. Digital PTZ mode returns before tracking, and moves reported by child
			// controls are ignored.
			if(FisheyeCam == NO_FISHEYE && MouseButtons.Left == e.Button  &&
				ModifierKeys == 0)
			{
				if (EPtzType.Digital == PTZType)
					return;
				if(sender.Equals(this))
				{
					this.Cursor = Cursors.Cross;
					miDragEndX = e.X;
					miDragEndY = e.Y;
				}
			}
		}
        public bool IsForward()
        {
            // MPEG reads the player's flag and ACC the wrapper's; with no ACC wrapper, or with
            // another codec, it reports forward.
            if (CurrVideoCodec.Equals(VideoCodec.MPEG))
            {
                return adMpegCtrl.FORWARD;
            }
            else
                if (CurrVideoCodec.Equals(VideoCodec.ACC))
                {
                    if (ACCPlaybackCtrl != null)
                        return ACCPlaybackCtrl.IsForward;
                }
                return true;
        }
        /// <summary>
        /// Mouse down event handler -retains mouse down position for digital zoom rectangle start location
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
		private void handleMouseDown(object sender, MouseEventArgs e)
		{
			// The drag start is kept only for a left press outside fisheye modes, but the public
			// mouse-down event is raised for every press.
			if (FisheyeCam == NO_FISHEYE)
			{
                if (MouseButtons.Left == e.Button)
                {
                    this.miDragStartX = e.X;
                    this.miDragStartY = e.Y;
                }
            }
            if (BelmeTraControl_MouseDown != null)
                BelmeTraControl_MouseDown(sender, e);
		}
        /// <summary>
        /// Called when mouse enters the control
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void handleMouseEnter(object sender, EventArgs e)
        {
            try
            {
                // Takes focus, so keys reach ProcessCmdKey, only when there is no parent form or
                // that form already has focus; hovering over an inactive window therefore doesn't
                // pull focus. The enter event is raised only while the toolbar is on.
                if (this.ParentForm == null || (this.ParentForm != null && this.ParentForm.ContainsFocus.Equals(true)))
                {
                    Focus();
                    if (mbShowToolbar.Equals(true))
                    {
                        if (BelmeTraControl_MouseEnter != null)
                            BelmeTraControl_MouseEnter(sender, e);
                    }
                }
            }
            catch (Exception ex)
            { CommonLib.logError(ModuleName, "handleMouseEnter", ex); }
        }
        /// <summary>
        /// Called when mouse leaves the control
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BelmeTra_MouseLeave(object sender, EventArgs e)
        {
            // MouseLeave also fires when the cursor moves onto a child control, so the event is
            // passed on only when the cursor is really outside. The bottom 15 pixels count as
            // outside too: on a 241-pixel-high control, any Y of 226 or more.
            Point p = this.PointToClient(Cursor.Position);
            if (p.X >= this.Width || p.X <= 0 || p.Y >= (this.Height - 15) || p.Y <= 0)
            {
                if (BelmeTraControl_MouseLeave != null)
                    BelmeTraControl_MouseLeave(sender, e);
            }
        }
        //Restart video
        private void RestartVideoThread()
        {
            // Replays CurrPlayerMode, so it works for any mode; the live case still starts its own
            // background thread through playVideo.
            stopVideo();
            playVideo(this.CurrPlayerMode);
        }

        #region Property functions
        #region AlertParameters
        //Set whether the alert text is visible
        /// <summary>
        /// Whether the text message if an alert is visible
        /// </summary>
        /// <param name="isVisible"> Alert Text is visible (typically only during alert) </param>
        public void setAlertTextVisible(bool isVisible)
        {
            mAlertTextVisible = isVisible;
        }
        /// <summary>
        /// Sets the alert text
        /// </summary>
        /// <param name="alertTxt"> Alert Text typically in capital letters </param>
        public void setAlertText(string alertTxt)
        {
            mAlertText = alertTxt;
        }
        /// <summary>
        /// Set the font of the alert text
        /// </summary>
        /// <param name="alertFont"> Alert Font</param>
        public void setAlertFont(Font alertFont)
        {
            mAlertFont = alertFont;
        }
        /// <summary>
        /// Sets the alert text color
        /// </summary>
        /// <param name="alertTxtColor">Color of the Alert Text</param>
        public void setAlertTextColor(Color alertTxtColor)
        {
            // The brush is rebuilt from the new color so the two stay in step.
            mAlertColor = alertTxtColor;
            mAlertBrush = new SolidBrush(mAlertColor);
        }
        #endregion
        /// <summary>
        /// Initializes the alert parameters
        /// -1 - Color of the text is Red
        /// </summary>
        public void initAlertParams()
        {
            // init calls this, so alert settings made through the setters before init are replaced
            // by hidden red "ALERT" text in 14-point fonts.
            mAlertColor = Color.Red;
            mDrawFormat = new StringFormat();
            mDrawFormat.FormatFlags = StringFormatFlags.FitBlackBox;
            mAlertFont = new Font("Arial Black", 14);
			mPrintFont = new Font( "Arial", 14);
            mAlertBrush = new SolidBrush(mAlertColor);
            mAlertText = "ALERT";
            mAlertTextVisible = false;                        
        }
        #endregion
        #region Init Functions
        /// <summary>
        	/// Initialization of parameters after the video control has been dropped on to the application
            /// Call this method only once for an instance of the BelmeTra control
            /// Excludes the following options
            /// Downsampling, DownsampleWidth done via properties
            /// </summary>
            /// <param name="pstrNVRIP">NVR IP Address</param>
            /// <param name="piCamIndex">Camera Index of the camera - that needs to be viewed</param>
            /// <param name="pstrCameraName">Display Name of the camera to be shown on the control</param>
            /// <param name="pstrCameraBrand">AXIS, IQEYE, VIDEOEDGE</param>
            /// <param name="pstrUserName">NVR User Name</param>
            /// <param name="pstrPassword">NVR Password</param>
            /// <param name="piCamFps">Viewing frame rate</param>
            /// <param name="pePtzType">Type of camera - whether it is analog or not - EPtzType.Optical</param>
            /// <param name="pbMegaPixelCamera">Set this value to true if the camera is a megapixel camera to buffer the display size</param>
            /// <param name="piFisheyeCam">Fisheye mode of the camera</param>
            /// <param name="pbLoadFisheyeLib">Set this value to true if the camera is a fisheye PTZ camera to load the fisheye panel specific xml and corresponding inbuilt jpeg bitmaps are loaded.</param>
            /// <param name="Codec">Video Codec to be initialized</param>
            /// <param name="Mode">Control or record playback mode</param>
            /// <param name="pstrNvrName">Name of the NVR</param>
        public void init(string pstrNVRIP, int piCamIndex, string pstrCameraName, 
                             string pstrCameraBrand, string pstrUserName,
                             string pstrPassword, int piCamFps,
                             EPtzType pePtzType, bool pbMegaPixelCamera,
                             int piFisheyeCam, bool pbLoadFisheyeLib, VideoCodec Codec,
                             PlayerMode Mode, string pstrNvrName)
        {
            try
            {
                // NVRIP comes first because its setter creates the CGI controller, which the
                // UserName and Password setters below update and which gets ENCRYPTED later.
                NVRIP = pstrNVRIP;
				CamIndex = piCamIndex;
				ViewFR = piCamFps ;
				CameraBrand = pstrCameraBrand;
				// The PTZType setter also swaps the PTZ button icons and the timer interval.
				PTZType = pePtzType;
				UserName = pstrUserName;
				Password = pstrPassword;
				CameraName = pstrCameraName;
				
                MegaPixelCamera = pbMegaPixelCamera;
                mbLoadFisheyeLib = pbLoadFisheyeLib;
                mNvrNameStr = pstrNvrName;
                CurrVideoCodec = Codec;
                CurrPlayerMode = Mode;
                // Recorded video always connects the PTZ controller as digital, whatever pePtzType
                // is, while live video uses the given type; both pass a DigitalPreset built from
                // the MPEG player's width and height.
                if (CurrPlayerMode == PlayerMode.RecVideo)
                {
                    this.mobjPTZControl.ConnectPTZ(NVRIP, CamIndex, CameraBrand, EPtzType.Digital,
                                                   UserName, Password, CurrVideoCodec,
                                                   new DigitalPreset(adMpegCtrl.Width, adMpegCtrl.Height),
                                                   Encrypted);
                }
                else
                {
                    this.mobjPTZControl.ConnectPTZ(NVRIP, CamIndex, CameraBrand, PTZType,
                                                  UserName, Password, CurrVideoCodec,
                                                  new DigitalPreset(adMpegCtrl.Width, adMpegCtrl.Height),
                                                  Encrypted);
                }
                // A new table on every init, so presets from an earlier camera don't carry over.
                htDigPresets = new Hashtable();
				initAlertParams();
                // From here on the live thread will connect.
                mbIsInitialized = true;
                mCGIctrl.ENCRYPTED = Encrypted;

                // Looks up the shared .NET service point for the NVR's URI, built from CommonLib's
                // prefix. An invalid address makes the Uri constructor throw; the catch below logs
                // it, and the codec setup that follows is skipped.
                mServicePoint = ServicePointManager.FindServicePoint(new Uri(CommonLib.ProtocolPrefix + NVRIP));

                // default .NET connection limit for a single service point is low, so set it to 64.
                mServicePoint.ConnectionLimit = 64;

                switch (Codec)
                {
                    // MPEG hides both ACC players, brings the MPEG player forward and initializes
                    // it, then sets the toolbars by mode.
                    case VideoCodec.MPEG:
                        // hide acc playback control
                        if (this.ACCPlaybackCtrl != null)
                            this.ACCPlaybackCtrl.Visible = false;
                        // hide acc live control
                        if (this.ACCLiveVideoCtrl != null)
                            this.ACCLiveVideoCtrl.Visible = false;

                        this.adMpegCtrl.Visible = true;
                        this.adMpegCtrl.BringToFront();

                        this.adMpegCtrl.init(NVRIP, CamIndex, CameraName, CameraBrand,
                                                UserName, Password, false, MegaPixelCamera, Mode, pePtzType);
                        if (CurrPlayerMode.Equals(PlayerMode.RecVideo))
                        {
                            // Recorded mode hides all of the player's own buttons and uses this
                            // control's playback toolbar instead.
                            this.adMpegCtrl.showButtons(false, false, false, false, false, false, false);
                            this.panelPBToolBar.Visible = true;
                        }
                        else if (CurrPlayerMode.Equals(PlayerMode.Live))
                        {
                            this.btnPrint.Visible = true;
							// Live MPEG shows the full screen, panic and print buttons and keeps
							// the host's toolbar and PTZ choices.
							showToolBarButtons(mbShowToolbar, true, false, true, false, false,
											mbShowPTZbuttons, true);
                        }
                        break;

                    case VideoCodec.ACC:
						if (CurrPlayerMode.Equals(PlayerMode.Live))
						{
							// The ActiveX may not have raised OnCreated yet; then
							// ACCLiveCtrlInitialized is still false, and playVideo configures the
							// control later.
							if (ACCLiveCtrlCreated)
							{
								this.initACCLiveVideoControl();						
							}
						}
						else
						{
							if (ACCPlaybackCtrl == null)
							{
								// Built once and reused on later inits; its finished-second and
								// pane-selected events feed CURR_DISP_TIME, FinDisplayingSec and
								// the mouse-down event.
								ACCPlaybackCtrl = new ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl();
								this.Controls.Add(ACCPlaybackCtrl);
								ACCPlaybackCtrl.BackColor = System.Drawing.Color.Black;
								ACCPlaybackCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
								ACCPlaybackCtrl.Location = new System.Drawing.Point(0, 36);
								ACCPlaybackCtrl.Name = "ACCPlaybackCtrl";
								ACCPlaybackCtrl.RaiseOnFinishedPlayingSecond = false;
								ACCPlaybackCtrl.Size = new System.Drawing.Size(428, 261);
								ACCPlaybackCtrl.TabIndex = 15;
								ACCPlaybackCtrl.Visible = false;
								ACCPlaybackCtrl.OnFinishedPlayingSecond +=
									new ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.OnFinishedPlayingSecondEventHandler(this.ACCPlaybackCtrl_OnFinishedPlayingSecond);
								ACCPlaybackCtrl.OnPaneSelected += new ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.OnPaneSelectedEventHandler(this.ACCPlaybackCtrl_OnPaneSelected);
								
							}
							// show acc playback control
							ACCPlaybackCtrl.Visible = true;
							// hide mpeg control
							if (this.adMpegCtrl != null)
								this.adMpegCtrl.Visible = false;
							// hide acc live control
							if (this.ACCLiveVideoCtrl != null)
								this.ACCLiveVideoCtrl.Visible = false;
							// Shows the camera name in the status label until playback starts and
							// hides it.
							showStatus(CameraName);
						}
                        break;
                }
                switch (Mode)
                {
                    case PlayerMode.Live:
                        // Live mode creates the preset folder if it is missing and loads any
                        // presets saved earlier for this NVR and camera; the path is kept for
                        // setPreset.
                        bool bexist = Directory.Exists(CommFilesPath + @"/DigitalPresets");
                        if (bexist == false)
                        {
                            Directory.CreateDirectory(CommFilesPath + @"/DigitalPresets");
                        }
                        FileInfo objFileInfo = new FileInfo(CommFilesPath + @"/DigitalPresets/" +
                                                                NVRIP + "-" + CamIndex + @"-digitalPresets.xml");
                        strDigPresetFileName = objFileInfo.FullName;
                        if (objFileInfo.Exists == true)
                        {
                            //Load the saved digital presets
                            mobjPTZControl.readDigitalPresets(ref htDigPresets, this.strDigPresetFileName);
                        }
                        break;
                    case PlayerMode.RecVideo:
                    case PlayerMode.FromFile:
                    case PlayerMode.FromPlaylist:
                        // Non-live modes reset the speed to "1 X", which applies it again through
                        // selectSpeed.
                        cmbSpeed.SelectedIndex = 1;
                        break;
					}
                }
                catch (Exception ex)
                {CommonLib.logError(ModuleName, "init ", ex);}
        }

        private void initACCLiveVideoControl()
        {
            try
            {
                // Enables and shows the ActiveX, hides the MPEG and ACC playback players and the
                // print button, and shows PTZ buttons only for optical cameras.
                ACCLiveVideoCtrl.EnableRtClickMenu = 0;
                ACCLiveVideoCtrl.Enabled = true;
                ACCLiveVideoCtrl.Visible = true;
                btnPrint.Visible = false;
                // show the default control
                this.showToolBarButtons(mbShowToolbar, true, false, true, false, false,
                                        this.PTZType == EPtzType.Optical ? this.mbShowPTZbuttons : false, false);

                //hide acc playback control
                if (this.ACCPlaybackCtrl != null)
                    this.ACCPlaybackCtrl.Visible = false;

                // hide mpeg control
                this.adMpegCtrl.Visible = false;

                ACCLiveVideoCtrl.ShowOverlay = 0;
                ACCLiveVideoCtrl.SetMode(1);
                ACCLiveVideoCtrl.KeepAlive = 30;
                // Places the ActiveX window below the PTZ panel when that panel is visible.
                resizeComponents();
                this.ACCLiveVideoCtrl.BringToFront();
                // Stops playVideo from running this again on later live starts.
                ACCLiveCtrlInitialized = true;
            }
            catch (Exception ec)
            { CommonLib.logError(ModuleName, "initACCLiveVideoControl ", ec); }
        }
        //connection functions for live
        //check if the RTSP port of the camera is reachable
        private bool checkRTSPConnection(string NVRIP, int CamIndex)
        {
            // Makes a full TCP connection to port 5554 plus the camera index, so camera 0 uses
            // 5554 and camera 3 uses 5557. Any failure is logged and reported as false, and the
            // client is closed on every path.
            bool bIsConnected = false;
            //RTSP streaming starts with port 5554 and goes for 5554 + camindex
            int iPort = 5554 + CamIndex;
            //use sockets to determine if the port on the NVR is open
            System.Net.Sockets.TcpClient tclient = new System.Net.Sockets.TcpClient();
            try
            {
                // Connect blocks the live thread until the connection succeeds or fails.
                tclient.Connect(NVRIP, iPort);
                bIsConnected = true;
            }
            catch (System.Net.Sockets.SocketException se)
            {
				CommonLib.logError(ModuleName, "checkRTSPConnection", se);
            }
            catch (Exception ge)
            {
				CommonLib.logError(ModuleName, "checkRTSPConnection", ge);
            }
            //releases the socket object any time
            if (tclient != null)
                tclient.Close();
            return bIsConnected;
        }
        #endregion
        #region Status and helper functions
        internal static void showError(string sMessage)
        {
            // Modal message box; it blocks the calling thread until it is dismissed.
            MessageBox.Show(sMessage, "LiveVideo Control", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }
        internal string[] splitString(string parentString, string delimStr)
        {
            string[] sArray = null;
            // Every character of delimStr acts as a separator and empty parts are kept, so "a::b"
            // split on ":" gives "a", "" and "b".
            char[] delimiter = delimStr.ToCharArray();
            sArray = parentString.Split(delimiter);
            return sArray;
        }
        //Shows the status label with the message
        private void showStatus(string sStatus)
        {
            try
            {
                // The live thread calls this too; off the UI thread it calls itself again through
                // Invoke and waits for that call to finish.
                if (mLblStatus.InvokeRequired)
                {
                    SetLabelCallback callback = new SetLabelCallback(showStatus);
                    this.Invoke(callback, new object[] { sStatus });
                }
                else
                {
                    // Brings the label in front, since the players share its docking area.
                    mLblStatus.Visible = true;
                    mLblStatus.Text = sStatus;
                    mLblStatus.BringToFront();
                }
            }
            catch (ThreadAbortException)
            { }
            catch (Exception ex)
            { CommonLib.logError(ModuleName, "showStatus(string): ", ex); }
        }
        /// <summary>
        /// Shows or hides the status label with the message
        /// </summary>
        /// <param name="pstrMessage">Status message</param>
        /// <param name="bShow">Whether the status label is visible</param>
        public void showStatus(string pstrMessage, bool bShow)
        {
            try
            {
                // Marshals to the UI thread the same way as the one-argument overload.
                if (mLblStatus.InvokeRequired)
                {
                    SetLabelVisibleCallback callback = new SetLabelVisibleCallback(showStatus);
                    this.Invoke(callback, new object[] { pstrMessage, bShow });
                }
                else
                {
                    // Hiding leaves the old text in place. Showing goes through the one-argument
                    // overload, and Refresh repaints at once instead of waiting for the message
                    // loop.
                    mLblStatus.Visible = bShow;
                    if (bShow)
                        showStatus(pstrMessage);
                    this.Refresh();
                }
            }
            catch (ThreadAbortException)
            { }
            catch (Exception ex)
            { CommonLib.logError(ModuleName, "showStatus(string,bool): ", ex); }
        }
        private void mLblStatus_MouseDown(object sender, MouseEventArgs e)
        {
            // Clicks on the status label count as clicks on the control.
            if (BelmeTraControl_MouseDown != null)
                BelmeTraControl_MouseDown(sender, e);
        }
        /// <summary>
        /// Shows or hides the tool bar buttons
        /// </summary>
        public void showToolBarButtons(bool pShowToolBar, bool pShowFullScreenBtn, bool pShowCameraCtrlBtn,
                                       bool pShowPanicBtn, bool pShowInstPlaybackBtn, bool pShowFisheyeBtn,
                                       bool pShowPtzButtons, bool pShowPrintBtn)
        {
            // Records whether the toolbar setting changes, because only then is the layout
            // resized.
            bool bToolbarChanged = false;
            try
            {
                if (mbShowToolbar != pShowToolBar)
                    bToolbarChanged = true;
                mbShowToolbar = pShowToolBar;
                // Stored before the ACC adjustments below, so the cached flag keeps the caller's
                // choice.
                mbShowPTZbuttons = pShowPtzButtons;
                if (CurrPlayerMode.Equals(PlayerMode.Live))
                {
                    //acc live video has neither digital ptz nor printing
                    if (CurrVideoCodec.Equals(VideoCodec.ACC))
                    {
                        // ACC live drops the PTZ buttons for digital cameras and always hides
                        // print.
                        if (PTZType.Equals(EPtzType.Digital))
                            pShowPtzButtons = false;
                        pShowPrintBtn = false;
                    }
                    if (mbShowToolbar)
                    {
                        panelPTZRecControls.Visible = true;
                        panelPBToolBar.Visible = false;
                    }
                    else
                    {
                        panelPTZRecControls.Visible = false;
                        panelPBToolBar.Visible = false;
                    }
                    // The preset spinner and buttons follow the PTZ flag, like the move and zoom
                    // buttons.
                    btnFullScreen.Visible = pShowFullScreenBtn;
                    btnCameraControl.Visible = pShowCameraCtrlBtn;
                    btnPanic.Visible = pShowPanicBtn;
                    btnMoveUp.Visible = pShowPtzButtons;
                    btnMoveDown.Visible = pShowPtzButtons;
                    btnMoveLeft.Visible = pShowPtzButtons;
                    btnMoveRight.Visible = pShowPtzButtons;
                    btnZoomIn.Visible = pShowPtzButtons;
                    btnZoomOut.Visible = pShowPtzButtons;
                    numUpDownPreset.Visible = pShowPtzButtons;
                    btnGoToPreset.Visible = pShowPtzButtons;
                    btnSetPreset.Visible = pShowPtzButtons;
                    btnPrint.Visible = pShowPrintBtn;
                }
                else
                {
                    if (mbShowToolbar)
                    {
                        panelPBToolBar.Visible = true;
                        panelPTZRecControls.Visible = false;
                    }
                    else
                    {
                        panelPTZRecControls.Visible = false;
                        panelPBToolBar.Visible = false;
                    }
                    // In playback, only ACC can show the print button.
                    if (CurrVideoCodec.Equals(VideoCodec.ACC))
                        btnPBPrint.Visible = pShowPrintBtn;
                    else
                        btnPBPrint.Visible = false;
                }
                if (bToolbarChanged)
                {
                    // The ACC live window is repositioned and repainted only once the ActiveX
                    // exists.
                    resizeComponents();
                    if (ACCLiveCtrlCreated)
                        ACCLiveVideoCtrl.Refresh();
                }
            }
            catch (ThreadAbortException)
            { }
            catch (Exception ex)
            { CommonLib.logError(ModuleName, "showToolBarButtons", ex); }
        }
        //Fits the status label and the video controls to the control size
        private void resizeComponents()
        {
            // Keeps the status label covering the whole control.
            mLblStatus.Width = this.Width;
            mLblStatus.Height = this.Height;
            mLblStatus.Top = mLblStatus.Left = 0;
            if (ACCLiveVideoCtrl != null && ACCLiveCtrlCreated)
            {
                ACCLiveVideoCtrl.Dock = DockStyle.Fill;
                ACCLiveVideoCtrl.Resize();
                // With the PTZ panel shown, the ACC window starts below it: a 241-pixel control
                // with a 20-pixel panel gives a window at Y 20 that is 221 high. Otherwise the
                // window fills the control.
                if (panelPTZRecControls.Visible)
                    ACCLiveVideoCtrl.SetWindowPosition(0, (short)panelPTZRecControls.Height,
                        (short)this.Width, (short)(this.Height - panelPTZRecControls.Height));
                else
                    ACCLiveVideoCtrl.SetWindowPosition(0, 0, (short)this.Width, (short)this.Height);
            }
            // The MPEG player is sized to the whole control.
            adMpegCtrl.Width = this.Width;
            adMpegCtrl.Height = this.Height;
        }
        private void BelmeTra_Resize(object sender, EventArgs e)
        {
            resizeComponents();
        }
        private void BelmeTra_Load(object sender, EventArgs e)
        {
            // The player made its window in its constructor and was added hidden before this control had one; Mono
            // moves such a window into its parent's only when the parent is shown with it visible, so it is added again.
            Controls.Remove(adMpegCtrl);
            Controls.Add(adMpegCtrl);
            // Mono's InvokeRequired asks no parent, so the status label that the live thread shows gets its window here.
            IntPtr statusWindow = mLblStatus.Handle;
            // Docking is set again after the re-add so the player and the label fill the control.
            adMpegCtrl.Dock = DockStyle.Fill;
            mLblStatus.Dock = DockStyle.Fill;
        }
        private void mPicBoxVideo_MouseLeave(object sender, EventArgs e)
        {
            // Uses the same outside-the-bounds test as BelmeTra_MouseLeave, including the 15-pixel
            // bottom margin.
            Point p = this.PointToClient(Cursor.Position);
            if (p.X >= this.Width || p.X <= 0 || p.Y >= (this.Height - 15) || p.Y <= 0)
            {
                if (BelmeTraControl_MouseLeave != null)
                    BelmeTraControl_MouseLeave(sender, e);
            }
        }
        private void lnkLblTryAgain_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Starts again in the mode used last.
            playVideo(CurrPlayerMode);
        }
        #endregion
        #region PTZ and preset functions
        /// <summary>
        /// Moves the camera to the preset position
        /// </summary>
        /// <param name="iPresetNo">Preset number</param>
        public void goToPreset(int iPresetNo)
        {
            try
            {
                // Optical presets go to the camera through the CGI controller, and only in live
                // mode; digital presets come from the table that init and setPreset fill.
                if (PTZType.Equals(EPtzType.Optical))
                {
                    if (CurrPlayerMode.Equals(PlayerMode.Live))
                        mCGIctrl.goToPreset(piCamIndex, iPresetNo);
                }
                else if (PTZType.Equals(EPtzType.Digital) && htDigPresets != null && htDigPresets.Count > 0)
                {
                    // Hashtable returns null for a number with no stored preset, so the check
                    // below leaves the view unchanged; fisheye cameras skip it as well.
                    DigitalPreset objPreset = (DigitalPreset)htDigPresets[iPresetNo];
                    if (objPreset != null && FisheyeCam == NO_FISHEYE)
                        UpdateDigitalPTZ(objPreset);
                }
            }
            catch (Exception ex)
            { CommonLib.logError(ModuleName, "GotoPreset", ex); }
        }
        private void btnGo_Click(object sender, EventArgs e)
        {
            // The spinner is limited to 1 through 10.
            goToPreset((int)numUpDownPreset.Value);
        }
        /// <summary>
        /// Stores the current position as a preset
        /// </summary>
        /// <param name="iPresentNum">Preset number</param>
        public void setPreset(int iPresentNum)
        {
            // The PTZ controller stores optical presets. Digital ones are built from the MPEG
            // player's current zoom or fisheye state, kept in the table and written to the preset
            // file; this relies on init having created the table and, in live mode, set the file
            // path.
            if (PTZType.Equals(EPtzType.Optical))
            {
                mobjPTZControl.SetPreset(iPresentNum);
            }
            else if (PTZType.Equals(EPtzType.Digital))
            {
                // Creates the file before the first preset is written to it.
                if (File.Exists(strDigPresetFileName).Equals(false))
                    mobjPTZControl.createDigiPresetXmlFile(strDigPresetFileName);
                DigitalPreset objPreset;
                // Without fisheye the preset records the control size, zoom value, zoom rectangle
                // and thumbnail marker; with fisheye it records the fisheye mode, pan, tilt and
                // zoom.
                if (miFisheyeCam == NO_FISHEYE)
                {
                    objPreset = new DigitalPreset(NVRIP, CameraName, CamIndex, iPresentNum, this.Width, this.Height,
                        adMpegCtrl.mfDZoomValue, adMpegCtrl.mfDZoomRectWidth, adMpegCtrl.mfDZoomRectHeight,
                        adMpegCtrl.mfDZoomRectTLX, adMpegCtrl.mfDZoomRectTLY,
                        adMpegCtrl.mfThumbnailMarkTLX, adMpegCtrl.mfThumbnailMarkTLY,
                        adMpegCtrl.mfThumbnailMarkBRX, adMpegCtrl.mfThumbnailMarkBRY);
                }
                else
                {
                    objPreset = new DigitalPreset(NVRIP, CameraName, CamIndex, iPresentNum,
                        adMpegCtrl.FishEyeCam, adMpegCtrl.FishEyePan, adMpegCtrl.FishEyeTilt, adMpegCtrl.FishEyeZoom);
                }
                // Hashtable.Add throws for an existing key, so the old entry is removed first, and
                // Remove on a missing key does nothing. Saving preset 4 twice leaves one entry 4
                // holding the newer position.
                if (htDigPresets.Count > 0)
                    htDigPresets.Remove(iPresentNum);
                htDigPresets.Add(iPresentNum, objPreset);
                // The last argument tells the controller whether the preset is a fisheye one.
                if (miFisheyeCam.Equals(NO_FISHEYE))
                    mobjPTZControl.AddPresetInXmlFile(strDigPresetFileName, objPreset, false);
                else
                    mobjPTZControl.AddPresetInXmlFile(strDigPresetFileName, objPreset, true);
            }
        }
        private void btnSetPreset_Click(object sender, EventArgs e)
        {
            setPreset((int)numUpDownPreset.Value);
        }
        private void btnCameraControl_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void btnInstPlayback_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void btnFullScreen_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void btnGo_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void btnMoveRight_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void btnMoveLeft_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void btnMoveDown_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void btnMoveUp_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void btnZoomIn_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void btnZoomOut_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        private void mPicThumbNail_MouseLeave(object sender, EventArgs e)
        {
            panelPTZRecControls_MouseLeave(sender, e);
        }
        //Raise the mouse leave only when the cursor has left the whole control
        private void panelPTZRecControls_MouseLeave(object sender, EventArgs e)
        {
            Point p = this.PointToClient(Cursor.Position);
            if (p.X >= this.Width || p.X <= 0 || p.Y >= this.Height || p.Y <= 0)
            {
                if (BelmeTraControl_MouseLeave != null)
                    BelmeTraControl_MouseLeave(sender, e);
            }
        }
        private void btnPanic_MouseDown(object sender, MouseEventArgs e)
        {
            // Raises an alarm on the NVR for this camera with a fixed message.
            mCGIctrl.raiseAlarm(piCamIndex, "Alert triggered by client application");
        }
        //Cycles through the fisheye modes
        private void btnFishEye_MouseDown(object sender, MouseEventArgs e)
        {
            // Cycles none, horizontal, dome and back to none, and the FisheyeCam setter adjusts
            // the PTZ timer on each step; unlisted values stay as they are.
            if (FisheyeCam.Equals(NO_FISHEYE))
                FisheyeCam = HORIZ_FISHEYE;
            else if (FisheyeCam.Equals(HORIZ_FISHEYE))
                FisheyeCam = DOME_FISHEYE;
            else if (FisheyeCam.Equals(DOME_FISHEYE))
                FisheyeCam = NO_FISHEYE;
        }
        private void btnCameraControl_MouseDown(object sender, MouseEventArgs e)
        {
            // These buttons only raise ButtonMouseDown with their type and leave the action to the
            // host.
            if (ButtonMouseDown != null)
                ButtonMouseDown(sender, PelneMex.CommonLib.BtnType.CameraControl, e);
        }
        private void btnInstPlayback_MouseDown(object sender, MouseEventArgs e)
        {
            if (ButtonMouseDown != null)
                ButtonMouseDown(sender, PelneMex.CommonLib.BtnType.InstantPlayback, e);
        }
        private void btnFullScreen_MouseDown(object sender, MouseEventArgs e)
        {
            if (ButtonMouseDown != null)
                ButtonMouseDown(sender, PelneMex.CommonLib.BtnType.FullScreen, e);
        }
        private void btnPrint_MouseDown(object sender, MouseEventArgs e)
        {
            // btnPrint and btnPBPrint share this handler, so both report Print.
            if (ButtonMouseDown != null)
                ButtonMouseDown(sender, PelneMex.CommonLib.BtnType.Print, e);
        }
        public void BringUpACCImageTools()
        {
            if (ACCPlaybackCtrl != null)
                ACCPlaybackCtrl.ShowImageTools();
        }
        public Bitmap getCurrentDispFrame(DateTime dtTime)
        {
            // The time is passed by reference to the player, but the reference is to this
            // parameter, so the caller's DateTime doesn't change.
            return adMpegCtrl.getCurrentDispFrame(ref dtTime);
        }
        public void setPtzCmd(PtzCmd PtzCmd)
        {
            // Together with doPTZOperation this lets the host drive PTZ the way the buttons do:
            // set the command, then send it.
            mobjPTZControl.setPtzCmd(PtzCmd);
        }
        public void doPTZOperation()
        {
            mobjPTZControl.DoPtzOperation();
        }
        private void btnMoveUp_MouseDown(object sender, MouseEventArgs e)
        {
            // Sets the command, sends it once at once and starts TimerPTZ to repeat it until
            // PTZButton_MouseUp stops both.
            mobjPTZControl.setPtzCmd(PtzCmd.MoveUp);
            mobjPTZControl.DoPtzOperation();
            TimerPTZ.Start();
        }
        private void btnMoveDown_MouseDown(object sender, MouseEventArgs e)
        {
            mobjPTZControl.setPtzCmd(PtzCmd.MoveDown);
            mobjPTZControl.DoPtzOperation();
            TimerPTZ.Start();
        }
        private void btnMoveLeft_MouseDown(object sender, MouseEventArgs e)
        {
            mobjPTZControl.setPtzCmd(PtzCmd.MoveLeft);
            mobjPTZControl.DoPtzOperation();
            TimerPTZ.Start();
        }
        private void btnMoveRight_MouseDown(object sender, MouseEventArgs e)
        {
            mobjPTZControl.setPtzCmd(PtzCmd.MoveRight);
            mobjPTZControl.DoPtzOperation();
            TimerPTZ.Start();
        }
        private void btnZoomOut_MouseDown(object sender, MouseEventArgs e)
        {
            // Holding Ctrl while pressing zoom out selects ZoomOut100 instead of a single step.
            if (Control.ModifierKeys == Keys.Control)
                mobjPTZControl.setPtzCmd(PtzCmd.ZoomOut100);
            else
                mobjPTZControl.setPtzCmd(PtzCmd.ZoomOut);
            mobjPTZControl.DoPtzOperation();
            TimerPTZ.Start();
        }
        private void btnZoomIn_MouseDown(object sender, MouseEventArgs e)
        {
            mobjPTZControl.setPtzCmd(PtzCmd.ZoomIn);
            mobjPTZControl.DoPtzOperation();
            TimerPTZ.Start();
        }
        //Arrow, plus and minus keys drive the PTZ commands
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // Only key-down messages start a PTZ command; each PTZ key sends its command once and
            // starts the timer. Other keys pass straight through, and base processing runs for
            // every message.
            if (msg.Msg == WM_KEYDOWN || msg.Msg == WM_SYSKEYDOWN)
            {
                bool bPtzKey = true;
                // Keys.Add and Keys.Subtract are the numeric-pad plus and minus keys.
                switch (keyData)
                {
                    case Keys.Left:
                        mobjPTZControl.setPtzCmd(PtzCmd.MoveLeft);
                        break;
                    case Keys.Right:
                        mobjPTZControl.setPtzCmd(PtzCmd.MoveRight);
                        break;
                    case Keys.Up:
                        mobjPTZControl.setPtzCmd(PtzCmd.MoveUp);
                        break;
                    case Keys.Down:
                        mobjPTZControl.setPtzCmd(PtzCmd.MoveDown);
                        break;
                    case Keys.Add:
                        mobjPTZControl.setPtzCmd(PtzCmd.ZoomIn);
                        break;
                    case Keys.Subtract:
                        if (Control.ModifierKeys == Keys.Control)
                            mobjPTZControl.setPtzCmd(PtzCmd.ZoomOut100);
                        else
                            mobjPTZControl.setPtzCmd(PtzCmd.ZoomOut);
                        break;
                    default:
                        bPtzKey = false;
                        break;
                }
                if (bPtzKey)
                {
                    mobjPTZControl.DoPtzOperation();
                    TimerPTZ.Start();
                }
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }
        //Stop the PTZ command on key release
        protected override bool ProcessKeyPreview(ref Message m)
        {
            // Any key release stops all PTZ motion and the repeat timer, not only the release of a
            // PTZ key.
            if (m.Msg == WM_KEYUP || m.Msg == WM_SYSKEYUP)
            {
                mobjPTZControl.StopAll();
                TimerPTZ.Stop();
            }
            return base.ProcessKeyPreview(ref m);
        }
        private void handleKeyUp(object sender, KeyEventArgs e)
        {
            // The control's own KeyUp also stops PTZ, guarded against a missing controller.
            if (mobjPTZControl != null)
                mobjPTZControl.StopAll();
            TimerPTZ.Stop();
        }
        private void PTZButton_MouseUp(object sender, MouseEventArgs e)
        {
            // All six PTZ buttons share this: releasing the mouse stops the camera and the repeat
            // timer.
            mobjPTZControl.StopAll();
            TimerPTZ.Stop();
        }
        //Repeat the current PTZ command while the button or key is held
        private void TimerPTZ_Tick(object sender, System.Timers.ElapsedEventArgs e)
        {
            // Runs on a thread-pool thread at TimerPTZ.Interval and sends again whichever command
            // was set last.
            mobjPTZControl.DoPtzOperation();
        }
        #endregion
        #region Misc LIVE functions

        //acc live video control events
        private void ACCLiveVideoCtrl_OnRBClick(object sender, AxNVRVIDEOLib._INvrVideoCtrlEvents_OnRBClickEvent e)
        {
        }
        #endregion
        #region Playback Event Handling and related functions
        /// <summary>
        /// Issues a playback command with the given speed
        /// </summary>
        /// <param name="enumPbCmd">Playback command</param>
        /// <param name="rate">Playback speed</param>
        public void issuePlaybackCommand(PlaybackCmd enumPbCmd, PlaybackSpeed rate)
        {
            // Live video has no playback commands, so they are ignored.
            if (CurrPlayerMode.Equals(PlayerMode.Live))
                return;
            //speed combo box index is one more than the speed value
            int iSpeedIndex = (int)rate + 1;
            // The combo index is the rate's integer value plus one, so a value of 1 selects index
            // 2, "2 X", and values -1 through 3 cover the five entries. Setting the index runs
            // selectSpeed through SelectedIndexChanged without raising the mouse-down event.
            bool bIsMpeg = CurrVideoCodec.Equals(VideoCodec.MPEG);
            // ACC commands need the playback wrapper; without it, only the speed index changes.
            bool bIsAcc = CurrVideoCodec.Equals(VideoCodec.ACC) && ACCPlaybackCtrl != null;
            switch (enumPbCmd)
            {
                case PlaybackCmd.Search:
                    cmbSpeed.SelectedIndex = iSpeedIndex;
                    break;
                case PlaybackCmd.Play:
                    cmbSpeed.SelectedIndex = iSpeedIndex;
                    if (bIsMpeg)
                    {
                        adMpegCtrl.FORWARD = true;
                        adMpegCtrl.PAUSE = false;
                    }
                    else if (bIsAcc)
                    {
                        // A paused ACC player is resumed before it is told to play forward.
                        if (ACCPlaybackCtrl.IsPaused)
                            ACCPlaybackCtrl.ResumePlayback();
                        ACCPlaybackCtrl.PlayForward();
                    }
                    break;
                case PlaybackCmd.Pause:
                    if (bIsMpeg)
                        adMpegCtrl.PAUSE = true;
                    else if (bIsAcc)
                        ACCPlaybackCtrl.PausePlayback();
                    break;
                case PlaybackCmd.StopPB:
                    if (bIsMpeg)
                        adMpegCtrl.stopPlayback();
                    else if (bIsAcc)
                    {
                        ACCPlaybackCtrl.PauseDownload();
                        ACCPlaybackCtrl.StopAndClearPlayback();
                    }
                    break;
                case PlaybackCmd.FastFwd:
                    if (bIsMpeg)
                    {
                        cmbSpeed.SelectedIndex = iSpeedIndex;
                        adMpegCtrl.FORWARD = true;
                    }
                    else if (bIsAcc)
                    {
                        // For ACC the direction changes before the speed is set, because
                        // selectSpeed picks a forward or reverse ACC speed from IsForward.
                        ACCPlaybackCtrl.PlayForward();
                        cmbSpeed.SelectedIndex = iSpeedIndex;
                    }
                    break;
                case PlaybackCmd.Rewind:
                    if (bIsMpeg)
                    {
                        cmbSpeed.SelectedIndex = iSpeedIndex;
                        adMpegCtrl.FORWARD = false;
                    }
                    else if (bIsAcc)
                    {
                        // Same order as FastFwd: reverse is set first, so the speed applied is a
                        // reverse one.
                        ACCPlaybackCtrl.PlayReverse();
                        cmbSpeed.SelectedIndex = iSpeedIndex;
                    }
                    break;
                case PlaybackCmd.PlayReverse:
                    cmbSpeed.SelectedIndex = iSpeedIndex;
                    if (bIsMpeg)
                    {
                        adMpegCtrl.FORWARD = false;
                        adMpegCtrl.PAUSE = false;
                    }
                    else if (bIsAcc)
                    {
                        if (ACCPlaybackCtrl.IsPaused)
                            ACCPlaybackCtrl.ResumePlayback();
                        ACCPlaybackCtrl.PlayReverse();
                    }
                    break;
            }
        }
        /// <summary>
        /// This is called upon pause button click in the tool bar for pausing the playback
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnPause_Click(object sender, EventArgs e)
        {
            // Pause and play toggle each other's buttons so that only the action that applies is
            // enabled.
            if (CurrVideoCodec.Equals(VideoCodec.MPEG))
            {
                adMpegCtrl.PAUSE = true;
            }
            else if (ACCPlaybackCtrl != null)
            {
                ACCPlaybackCtrl.PausePlayback();
            }
            btnPause.Enabled = false;
            btnPlay.Enabled = true;
        }
        /// <summary>
        /// This is called upon play button click in the tool bar for resuming the playback
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnPlay_Click(object sender, EventArgs e)
        {
            if (CurrVideoCodec.Equals(VideoCodec.MPEG))
            {
                adMpegCtrl.PAUSE = false;
            }
            else if (ACCPlaybackCtrl != null)
            {
                ACCPlaybackCtrl.ResumePlayback();
            }
            btnPause.Enabled = true;
            btnPlay.Enabled = false;
        }

        /// <summary>
        /// Called on clicking the tool bar buttons in BelmeTra version of scrubbing mpeg video in forward direction
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnForward_Click(object sender, EventArgs e)
        {
            if (CurrVideoCodec.Equals(VideoCodec.MPEG))
            {
                adMpegCtrl.FORWARD = true;
            }
            else if (CurrVideoCodec.Equals(VideoCodec.ACC) && ACCPlaybackCtrl != null)
            {
                // ACC speed values encode the direction, so the current speed is applied again
                // after switching to forward.
                ACCPlaybackCtrl.PlayForward();
                //Select the SpeedIndex here to ensure Fastforward has a speed set
                selectSpeed(cmbSpeed.SelectedIndex);
            }
            btnForward.Enabled = false;
            btnReverse.Enabled = true;
        }
        /// <summary>
        /// Called on clicking the tool bar buttons in BelmeTra version of scrubbing mpeg video in reverse direction
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnReverse_Click(object sender, EventArgs e)
        {
            if (CurrVideoCodec.Equals(VideoCodec.MPEG))
            {
                adMpegCtrl.FORWARD = false;
            }
            else if (CurrVideoCodec.Equals(VideoCodec.ACC) && ACCPlaybackCtrl != null)
            {
                ACCPlaybackCtrl.PlayReverse();
                //Select the SpeedIndex here to ensure reverse playback has a speed set
                selectSpeed(cmbSpeed.SelectedIndex);
            }
            // The direction just chosen is disabled and the other one enabled.
            btnReverse.Enabled = false;
            btnForward.Enabled = true;
        }

        /// <summary>
        /// Called on clicking the tool bar buttons in BelmeTra version of stopping mpeg playback
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnStop_Click(object sender, EventArgs e)
        {
            // Stops playback only; the buttons and mbWasPreviouslyStarted are left for stopVideo.
            if (CurrVideoCodec.Equals(VideoCodec.MPEG))
            {
                adMpegCtrl.stopPlayback();
            }
            else if (ACCPlaybackCtrl != null)
            {
                ACCPlaybackCtrl.PauseDownload();
                ACCPlaybackCtrl.StopAndClearPlayback();
            }
        }

        /// <summary>
        /// Happens during the command speed drop down selection change
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cmbSpeed_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Applies the speed at once; the mouse-down event is raised only when the change came
            // from a user click on the box.
            selectSpeed(cmbSpeed.SelectedIndex);
            if (BelmeTraControl_MouseDown != null && mCmdSpeedMouseDown == true)
                BelmeTraControl_MouseDown(sender, e);
            // Reset every time, so later programmatic index changes raise no event.
            mCmdSpeedMouseDown = false;
        }
		/// <summary>
		/// The speed chosen last through selectSpeed.
		/// </summary>
		public PlaybackSpeed CurrPlayBackSpeed{get{return mCurrPlaybackSpeed;}}
        private void selectSpeed(int Speed)
        {
            // Maps combo indexes to speeds. MPEG CURRSPEED is the index minus one, so 0 gives -1
            // and 4 gives 3, while ACC uses 1X for both indexes 0 and 1 and 2X to 4X above them,
            // in the current direction. Indexes outside 0 to 4, such as -1 for no selection,
            // change nothing.
            switch (Speed)
            {
                case 0:
					mCurrPlaybackSpeed = PlaybackSpeed.SpeedSlow;
                    if (CurrVideoCodec.Equals(VideoCodec.MPEG))
                    {
                        adMpegCtrl.CURRSPEED = -1;
                    }
                    else if (CurrVideoCodec.Equals(VideoCodec.ACC))
                    {
                        ACCPlaybackCtrl.setSpeed(ACCPlaybackCtrl.IsForward ?
                            ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Fwd1X :
                            ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Rev1X);
                    }
                    break;
				case 1:
					mCurrPlaybackSpeed = PlaybackSpeed.SpeedNormal;
					if (CurrVideoCodec.Equals(VideoCodec.MPEG))
					{
						adMpegCtrl.CURRSPEED = 0;
					}
					else if (CurrVideoCodec.Equals(VideoCodec.ACC))
					{
						ACCPlaybackCtrl.setSpeed(ACCPlaybackCtrl.IsForward ?
							ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Fwd1X :
							ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Rev1X);
					}
					break;
                case 2:
					mCurrPlaybackSpeed = PlaybackSpeed.Speed2x;
					if (CurrVideoCodec.Equals(VideoCodec.MPEG))
                    {
                        adMpegCtrl.CURRSPEED = 1;
                    }
                    else if (CurrVideoCodec.Equals(VideoCodec.ACC))
                    {
                        ACCPlaybackCtrl.setSpeed(ACCPlaybackCtrl.IsForward ?
                            ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Fwd2X :
                            ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Rev2X);
                    }
                    break;
                case 3:
					mCurrPlaybackSpeed = PlaybackSpeed.Speed3x;
					if (CurrVideoCodec.Equals(VideoCodec.MPEG))
                    {
                        adMpegCtrl.CURRSPEED = 2;
                    }
                    else if (CurrVideoCodec.Equals(VideoCodec.ACC))
                    {
                        ACCPlaybackCtrl.setSpeed(ACCPlaybackCtrl.IsForward ?
                            ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Fwd3X :
                            ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Rev3X);
                    }
                    break;
                case 4:
					mCurrPlaybackSpeed = PlaybackSpeed.Speed4x;
					if (CurrVideoCodec.Equals(VideoCodec.MPEG))
                    {
                        adMpegCtrl.CURRSPEED = 3;
                    }
                    else if (CurrVideoCodec.Equals(VideoCodec.ACC))
                    {
                        ACCPlaybackCtrl.setSpeed(ACCPlaybackCtrl.IsForward ?
                            ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Fwd4X :
                            ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Rev4X);
                    }
                    break;
            }
        }

        #endregion
        #region Event Handlers
        private void adMpegCtrl_MPEGVideo_MouseDown(object sender, EventArgs e)
        {
			// Clicks on the MPEG player are passed on as clicks on this control.
			if(BelmeTraControl_MouseDown != null)
				BelmeTraControl_MouseDown(sender, e);	
		}

        private void ACCLiveVideoCtrl_OnPaneSelect(object sender, AxNVRVIDEOLib._INvrVideoCtrlEvents_OnPaneSelectEvent e)
		{
			// A pane selection in either ACC player counts as a mouse down; the live one passes
			// the ActiveX as the sender and the playback one passes this control.
			if(BelmeTraControl_MouseDown != null)
				BelmeTraControl_MouseDown(sender, new EventArgs());	
		}
		private void ACCPlaybackCtrl_OnPaneSelected(short sCamera, short sPane)
		{
			if(BelmeTraControl_MouseDown != null)
				BelmeTraControl_MouseDown(this, new EventArgs());	
		}
		private void ACCLiveVideoCtrl_OnCameraInfo(string BSTR, short i, short j)
		{
		}
		
		private void ACCLiveVideoCtrl_OnUnexpectedDroppedConnection(object sender, AxNVRVIDEOLib._INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEvent e)
		{
            // Reported only while ACC live is active.
            if(CurrVideoCodec.Equals(VideoCodec.ACC)  == true && CurrPlayerMode.Equals(PlayerMode.Live))
            {
                showStatus("Error displaying " + CurrVideoCodec.ToString() + " Live Video: Unexpected Dropped Connection");
            }
		}
		//Called by the acc playback control after each second has been played
		private void ACCPlaybackCtrl_OnFinishedPlayingSecond(System.DateTime dtTime, string sFileName)
		{
            // Ignored unless ACC is playing recorded or file video.
            if (CurrVideoCodec.Equals(VideoCodec.ACC)  == true && !CurrPlayerMode.Equals(PlayerMode.Live))
            {
                CURR_DISP_TIME = dtTime;
                if (bRaiseEventForEverySec == true)
                    OnFinDisplayingSec(this, dtTime);
            }
		}
        private void adMpegCtrl_FinDisplayingSec(object sender, DateTime value1)
        {
            // Takes the time from the player rather than from the event value, but passes the
            // event value on.
            CURR_DISP_TIME = adMpegCtrl.CURR_DISP_TIME;
            if (bRaiseEventForEverySec == true)
                OnFinDisplayingSec(this, value1);
        }
        private void ACCLiveVideoCtrl_OnCreated(object sender, EventArgs e)
        {
            // Marks the ActiveX as ready; from then on resizeComponents, showToolBarButtons and
            // init may configure it.
            ACCLiveCtrlCreated = true;
            ACCLiveVideoCtrl.EnableRtClickMenu = 0;
        }
        #endregion
        #region Frame and Second display functions
        // jump
        public void ShowNextFrame()
        {
            // ACC steps one frame in the current direction; MPEG gets a flag that the player acts
            // on.
            if (this.CurrVideoCodec.Equals(VideoCodec.ACC))
            {
                if(ACCPlaybackCtrl.IsForward)
                    ACCPlaybackCtrl.ShowNextFrame();
                else
                    ACCPlaybackCtrl.ShowPreviousFrame();
            }
            else if (this.CurrVideoCodec.Equals(VideoCodec.MPEG))
            {
                this.adMpegCtrl.ShowNextFrame = true;
            }
        }
        public void ShowNextSecond()
        {
            // ACC has no one-second step. In synchronized MPEG playback, CANDISPSEC lets the
            // player show its next second; otherwise ShowNextSecond asks for it.
            if (this.CurrVideoCodec.Equals(VideoCodec.ACC))
            {
                return;
            }
            else if (this.CurrVideoCodec.Equals(VideoCodec.MPEG))
            {
                //synchronized playback displays the second on demand
                if (SyncPlayback == true)
                    this.adMpegCtrl.CANDISPSEC = true;
                else
                    this.adMpegCtrl.ShowNextSecond = true;
            }
        }
       
        #endregion
        //Brings the acc live video control to the front on an incident drop
        private void ACCLiveVideoCtrl_OnIncidentDrop(object sender, AxNVRVIDEOLib._INvrVideoCtrlEvents_OnIncidentDropEvent e)
        {
            // Brings the live ActiveX in front of the other controls while ACC live is active.
            if (this.CurrVideoCodec.Equals(VideoCodec.ACC) == true && this.CurrPlayerMode.Equals(PlayerMode.Live))
            {
                this.ACCLiveVideoCtrl.BringToFront();
            }
        }
        /// <summary>
        /// Called back during the acc live video control's auto retry process.
        /// Shows the retry count and requests the live RTSP URL from the NVR again.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ACCLiveVideoCtrl_OnCameraRetry(object sender, AxNVRVIDEOLib._INvrVideoCtrlEvents_OnCameraRetryEvent e)
        {
            //Mpt-369 no retrying when playback search has been chosen - playback/export
            if (CurrVideoCodec.Equals(VideoCodec.ACC) == true && CurrPlayerMode.Equals(PlayerMode.Live))
            {
                // Counts retries for the status text; the URL request uses the three-second
                // timeout, and any error is only logged.
                ++RetryAttemptCount;
                if (RetryAttemptCount >= 1)
                {
                    try
                    {
                        showStatus("Retrying-" + RetryAttemptCount + "...", true);
                        mCGIctrl.TIMEOUT = TIMEOUT3SEC;
                        mCGIctrl.getLiveViewRTSP_URL(CamIndex);
                    }
                    catch (Exception se)
                    { CommonLib.logError(ModuleName, "ACCLiveVideoCtrl_OnCameraRetry", se); }
                }
            }
        }
        //Tool Bar Buttons Visibility
        #region ToolBar Buttons

        //Show or hide the ISO export panel - MPT-322
        private void btnISO_Click(object sender, EventArgs e)
        {
            // Toggles between the 20-pixel top row and the 65-pixel height that reveals the ISO
            // export row; any other height collapses to 20.
            if (panelPBToolBar.Height.Equals(20))
            {
                panelPBToolBar.Height = 65;
            }
            else
            {
                panelPBToolBar.Height = 20;
            }
        }
        private void btnGo_Click_1(object sender, EventArgs e)
        {
            try
            {
                // Builds the export request from the search start date, the chosen duration and
                // the start hour and minute, then hands it to the shell with Process.Start; with
                // no NVR address nothing happens.
                if ((NVRIP != null) && (NVRIP != ""))
                {
                    // numMins comes from objIsoMin at the selected index, so index 5 gives 10; the
                    // hour and minute are the two-digit texts of the combo boxes.
                    string strCGIString = CommonLib.ProtocolPrefix + NVRIP + "/vz-cgi/createVZIso?" +
                        "camIndex=" + CamIndex + "&year=" + Playback_StartTime.Year + "&day=" + Playback_StartTime.Day +
                        "&month=" + Playback_StartTime.Month + "&numMins=" + objIsoMin[cmMinIso.SelectedIndex].ValueMem +
                        "&sh=" + cmbHourIso.Text + "&sm=" + cmbMinIso.Text;

                    System.Diagnostics.Process.Start(strCGIString);
                }
            }
            catch (Exception ex)
            { CommonLib.logError(ModuleName, "btnGo_Click_1", ex); }
        }
        //Hide the current interface
        private void btnHide_Click(object sender, EventArgs e)
        {
            // Collapses the toolbar back to its top row.
            panelPBToolBar.Height = panelTop.Height;
        }
        //Capacity and Minutes and GO
        private void createIsoMinArray()
        {
            // Order and count match the 14 designer items of cmMinIso and the array size, so each
            // selectable index points to the right entry.
            objIsoMin[0] = new IsoMin("1 min", 1);
            objIsoMin[1] = new IsoMin("2 min", 2);
            objIsoMin[2] = new IsoMin("3 min", 3);
            objIsoMin[3] = new IsoMin("4 min", 4);
            objIsoMin[4] = new IsoMin("5 min", 5);
            objIsoMin[5] = new IsoMin("10 min", 10);
            objIsoMin[6] = new IsoMin("15 min", 15);
            objIsoMin[7] = new IsoMin("20 min", 20);
            objIsoMin[8] = new IsoMin("30 min", 30);
            objIsoMin[9] = new IsoMin("45 min", 45);
            objIsoMin[10] = new IsoMin("60 min", 60);
            objIsoMin[11] = new IsoMin("75 min", 75);
            objIsoMin[12] = new IsoMin("90 min", 90);
            objIsoMin[13] = new IsoMin("120 min", 120);
        }
        private void cmbSpeed_MouseDown(object sender, MouseEventArgs e)
        {
            mCmdSpeedMouseDown = true;
        }
        #endregion
        #region Class ISOMingen
        /// <summary>
        /// A display and value pair bound to cmMinIso through DisplayMem and ValueMem; both are
        /// fixed when the object is constructed.
        /// </summary>
        private class IsoMin
        {
            private int iValue;
            private string strDisplay;
            public string DisplayMem
            {
                get { return strDisplay; }
            }
            public int ValueMem
            {
                get { return iValue; }
            }
            public IsoMin(string pstrDisplayMem, int piValueMem)
            {
                strDisplay = pstrDisplayMem;
                iValue = piValueMem;
            }
        }
        #endregion
    }
}
