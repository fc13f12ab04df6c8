/*
 * Holds the state and public settings of a Windows Forms playback control that shows camera video
 * fetched from a server: speed, direction, pause, theme, selection, fisheye mode and connection
 * details. A speed change becomes a scaled SLEEP value and a matching speed-box index. Pause and
 * per-second display flags are written under the mOSecSync lock and pulsed, so any thread waiting
 * on that object wakes and reads the new state. Fisheye modes configure the native LSDotNetSupport
 * library through an integer id and turn off the JPEG acceleration path. Setting the
 * finished-second flag to true raises FinDisplayingSec, and the finalizer calls stopPlayback.
 */
using System;
using System.ComponentModel;
using System.Net;
using System.IO;
using System.Threading;
using System.Timers;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using static PelneMex.CommonLib;
using JaldeVan;

namespace com.mivibex.Playback
{
    /// <summary>
    /// Summary description for StreamingPlayback.
    /// </summary>
    public partial class PelreTec : System.Windows.Forms.UserControl
    {

        #region Constants
        /// <summary>
        /// Timeouts in milliseconds, as TIMEOUT5SEC = 5000 shows: 30000 is 30 seconds and 8000 is 8
        /// seconds.
        /// </summary>
        private const int SERVERTIMEOUT = 30000;
        private const int RESPTIMEOUT = 8000;
        private const int TIMEOUT5SEC = 5000;
        private const int TIMEOUT15SEC = 15000;
        /// <summary>
        /// Each header prefix includes the colon and the trailing space, so "Content-Length: " is
        /// 16 characters long.
        /// </summary>
        private const string CONTENT_LENGTH_HEADER_PREFIX = "Content-Length: ";
        private const string PRAGMA_HEADER_PREFIX = "Pragma: ";
        /// <summary>
        /// msProtocolPrefix takes one of these two values, and the Encrypted setter chooses which
        /// one.
        /// </summary>
        private const string HTTP = "http://";
        private const string HTTPS = "https://";

        private const int THUMBNAIL_SIZE_RATIO = 5;
        private const int ADSTEPVALUE = 20;
        private const int MEANVALUE = 50;
        private const int PTZINTERVAL = 500;

        // Constants used for PTZ Control Commands
        private const string MOVELEFT = "LEFT";
        private const string MOVERIGHT = "RIGHT";
        private const string MOVEUP = "UP";
        private const string MOVEDOWN = "DOWN";
        private const string ZOOMIN = "ZIN";
        private const string ZOOMOUT = "ZOUT";

        // Constants used for decoding
        private const int PREBUFFERSIZE = 1800;
        /// <summary>
        /// Speed levels run from -1 to 4. The CURRSPEED setter turns level n into speed-box index n
        /// + 1, so Slow is index 0 and 5X is index 5.
        /// </summary>
        private const int SPEEDSLOW = -1;
        private const int SPEEDNORMAL = 0;
        private const int SPEED2X = 1;
        private const int SPEED3X = 2;
        private const int SPEED4X = 3;
        private const int SPEED5X = 4;

        /// <summary>
        /// Base sleep values for each speed level. CURRSPEED multiplies the chosen value by 30
        /// before storing it in SLEEP.
        /// </summary>
        private const int SLEEPSLOW = 70;
        private const int SLEEPNORMAL = 33;
        private const int SLEEP2X = 16;
        private const int SLEEP3X = 10;
        private const int SLEEPFASTEST = 5;
        /// <summary>
        /// Slow and normal speeds both step one frame, and only the faster levels step more.
        /// </summary>
        private const int FRAMEINC_SLOW = 1;
        private const int FRAMEINC_NORMAL = 1;
        private const int FRAMEINC_2X = 2;
        private const int FRAMEINC_3X = 3;
        private const int FRAMEINC_FASTEST = 4;

        // Constants used in Decoding
        private const int PRAGMA_TIME = 0;
        private const int PRAGMA_SEQ = 1;
        private const int PRAGMA_COPIES = 2;

        // Constants for Sleep time
        private const int SLEEP1MSEC = 1;
        private const int SLEEP3MSEC = 3;
        private const int SLEEP5MSEC = 5;

        /// <summary>
        /// Each status prefix ends with a space, "Ready " included.
        /// </summary>
        private const string DISPLAYING = "Playing back: ";
        private const string REVERSE = "Reverse: ";
        private const string STOPPED = "Ready ";
        private const string PAUSED = "Paused: ";

        /// <summary>
        /// Theme codes read by SELECTED. THEME's switch uses the literal values 1 and 2 for these,
        /// and NONE has no case there.
        /// </summary>
        private const short NONE = 0;
        private const short STEELGRAY = 1;
        private const short AQUABLUE = 2;

        private string msUrl;
        private string msLiveUrl;

        private string msProtocolPrefix;
        private const string ARECONT = "arecont";
        private const string IQEYE = "iqeye";
        private const string VZ_DEMO_CAM = "vz";
        private const int BMP_MAGIC_COOKIE = 0x4d42;   /* Windows Bitmap "BM" */
        /// <summary>
        /// 14 is the byte length of the standard BMP file header.
        /// </summary>
        private const int BMPFILE_HEADERLEN = 14;
        /// <summary>
        /// Fisheye limits: pan from -360 to 360 and tilt from -118 to 118. The defaults below fall
        /// inside these ranges: pan 0, tilt 0 for horizontal and -60 for dome.
        /// </summary>
        private const int FISHEYE_FLOOR_PAN = -360;
        private const int FISHEYE_CEIL_PAN = 360;
        private const int FISHEYE_FLOOR_TILT = -118;
        private const int FISHEYE_CEIL_TILT = 118;
        /// <summary>
        /// Values for FishEyeCam. Only 1 and 2 turn on the fisheye path in its setter, and the
        /// ICON_ constants below index imgListIcons in the same order.
        /// </summary>
        private const int NO_FISHEYE = 0;
        private const int HORIZ_FISHEYE = 1;
        private const int DOME_FISHEYE = 2;
        private const float DEF_FISHEYE_PAN = 0.0F;
        private const float DEF_HORIZ_FISHEYE_TILT = 0.0F;
        private const float DEF_DOME_FISHEYE_TILT = -60.0F;
        private const float DEF_FISHEYE_ZOOM = 0.5F;
        private const int ICON_NOFISHEYE = 0;
        private const int ICON_HORIZ_FISHEYE = 1;
        private const int ICON_DOME_FISHEYE = 2;
        private const short VZ_TIME_FORMAT = 0;

        // Thread handler
        private Thread  mTDisplayThread = null;
        private Thread mTDispLiveThread = null;
        private Thread mTFetchLiveThread = null;
        private Thread mTTouchLiveUIDThread = null;

        /// Sync Playback
        private Thread mTDispSyncThread = null;
        private Thread mTFetchSyncThread = null;

        /// <summary>
        /// To display the connection status to the NVR
        /// </summary>
        private Thread mTConnectProgressThread = null;
        // Thread handler

        // byte buffers
        private byte[] mbyteCurrentImageBytes = null;
        private byte[] mbyteCurrLiveImgBytes = null;
        private Random mRRandom = null;
        private ServicePoint mServicePoint = null;
        private ulong mulUID;
        /* Copy of memory to prevent memory corruption */
        private System.Runtime.InteropServices.GCHandle gcLocalImgBytes;
        private System.Runtime.InteropServices.GCHandle gcbmpBytes;
        private System.Runtime.InteropServices.GCHandle gcSourceBmpBytes;
        private System.Runtime.InteropServices.GCHandle gcDestBmpBytes;

        private System.Runtime.InteropServices.GCHandle gcLiveImgBytes;
        private System.Runtime.InteropServices.GCHandle gcLivebmpBytes;

        /* FishEye Handling */
        [DllImport("gdi32.dll")]
        internal static extern bool BitBlt(IntPtr hdcDest, int nXDest, int nYDest, int nWidth, int nHeight, IntPtr hdcSrc, int nXSrc, int nYSrc, int dwRop);
        /// <summary>
        /// Each LS_ call below except the size and create functions takes an integer id first.
        /// FishEyeCam passes miUniqueIdForLS, so reset and dome settings apply to this control's
        /// record.
        /// </summary>
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_Reset(int guid);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_SetPTZ(int guid, double pan, double tilt, double zoom, bool update);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_ProcessBitmap(int guid, IntPtr ipSourceBmpPtr, IntPtr ipDestBitmapPtr, int ipDestBmpWidth, int ipDestBmpHeight, int ipViewMode);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_GetResultBitmap(int guid, IntPtr ipDestBitmapPtr);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_SetCalibrationCircle(int guid, int centerx, int centery, int radiusx, int radiusy);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_SetReferencePTZR(int guid, double pan, double tilt, double zoom, double rotate);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_SetCameraIsDome(int guid, bool bDomeCamera);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern int LS_CalculateSerializedBitmapSize(int width, int height, int depth);

        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_ShareData(int guid);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_NoShareData(int guid);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_ShareSourceData(int guid);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_NoShareSourceData(int guid);
        [DllImport("LSDotNetSupport.dll")]
        internal static extern int LS_CreateSourceRecord();

        /* Intel image acceleration library calls */
        /* C function PPIMAGE_DLLEXPORT int JpegToBitmap( void* jpegPtr, int jpegLen, void* bitmapPtr, int* bitmapSize, int destWidth, int destHeight ) */
        /* The caller needs tp ensure that enough memory is allocated in the bitmap. Destwidth x destHeight X 3 */
        [DllImport("TridentImgAccl.dll")]
        internal static extern int JpegToBitmap(IntPtr ipJpegPtr, int ipJpegBufferSize, IntPtr ipBitmapPtr, ref int BmpSize, int destWidth, int destHeight);

        // bool
        private bool mbShowProgressUpdate;
        private bool mbMouseWasDragged;
        private Graphics mGPlaybackGraphics;
        private Graphics mGThumbnailGraphics;
        private Pen mPDragRectPen;
        private Pen mPThumbnailMarkRectPen;
        private bool mbWasPreviouslyStarted;
        private float mfDZoomValue;
        private float mfDZoomRectWidth;
        private float mfDZoomRectHeight;
        private float mfDZoomRectTLX;
        private float mfDZoomRectTLY;
        private float mfThumbnailMarkTLX;
        private float mfThumbnailMarkTLY;
        private float mfThumbnailMarkBRX;
        private float mfThumbnailMarkBRY;
        internal object mOImageSync;
        internal object mOLiveImgSync;
        private bool mbLiveImgAvailable;
        private bool mbImageAvailable;
        private object mOImageSync1;
        // bool
        private bool mbFetchBufferRead;
        private object mExportVideoSync;
        // bool
        private object mOSecSync;
        /// <summary>
        /// Shared lock for bPause and bCanDispSec. PAUSE and CANDISPSEC write them under this lock
        /// and call PulseAll on it.
        /// </summary>
        private bool bCanDispSec;

        private bool bFinDispSec;
        private bool bPause;
        /// <summary>
        /// Written by PAUSE and read through PlayingVideo.
        /// </summary>
        private bool bPlayingVideo;
        private bool bDirectionChanged;
        private bool bShowLiveVideo;
        private bool mbShowNextFrame;

        // Importants variables for the playback control
        private Panel mPicThumbNail;
        private Button btnStop;
        private Button btnFishEye;

        private bool mbCmbSpeedMouseDown;
        private VZCGIControl mObjCgiCtrl;
        private IContainer components;
        private ProgressBar mPBConnectionProgress;
        private Label lblTime;
        private Label lblStatus;
        private Button btnHide;
        private GroupBox grpBoxExportISO;
        private Button btnGo;
        private Label lblColon;
        private ComboBox cmbMinIso;
        private ComboBox cmbHourIso;
        private Label lblStartAt;
        private ComboBox cmMinIso;
        private Label lblExport;
        private ComboBox cmbSpeed;
        private Button btnForward;
        private Button btnReverse;
        private Label lblColon1;
        private ComboBox cmbMin;
        private ComboBox cmbHour;
        private Button btnPause;
        private Button btnPlay;
        private Button btnSearch;
        private DateTimePicker dtTimePickStartDate;
        private Button btnViewSnapShots;
        private Panel panelSearch;
        private Panel panelPlayControls;
        private Button btnToggle;
        private Panel panelToolBar;
        private Panel panelStatusBar;
        private Button btnSync;
        private Button btnLiveVideo;
        private ImageList imgListColors;
        private Panel panelTop;
        private Panel panelISOControl;
        private Button btnISO;
        private StreamWriter pSErrorData;

        // Bitmap to display
        private Image mBMImageBuffer;
        private Image mBMLiveImageBuffer;

        // This timer is used to give a gap between the Tilt commands issued
        private System.Timers.Timer TimerPTZ;

        // New PTZ command class use to implement the PTZ command
        private PtzCmd strPTZcmd;

        /// <summary>
        /// Speed level from -1 to 4, written through CURRSPEED's setter, which keeps SLEEP and the
        /// speed box in step.
        /// </summary>
        private int miCurrSpeed;
        private DateTime mdtCurrFetchTime;
        private ToolTip toolTipStrPb;
        private int miYear;
        private int miMonth;
        private int miDay;

        private int miHour;
        private int miMin;
        private int miStartSec;

        private DateTime mdtEndTime;
        private bool mbEndTimeSet;
        private bool bRaiseEventDispSec;

        private Button btnPrint;

        /// <summary>
        /// alert
        /// </summary>
        private int iDrawAreaHeight;
        private bool mAlertTextVisible;
        private StringFormat mDrawFormat;
        private Point mStartLoc;
        private Size mRectSize;
        private Font mAlertFont;
        private SolidBrush mAlertBrush;
        private Color mAlertColor;
        private Rectangle mAlertRect;
        private string mAlertText;
        private ImageList imgListIcons;
        private byte[] mDispVideoBMPBytes;
        private byte[] mThumnailBMPBytes;
        /// <summary>
        /// Backing flag for UseImgAccl. The FishEyeCam setter clears it through that property for
        /// fisheye cameras.
        /// </summary>
        private bool mbUseIntelLib;
        private bool mbLoadFishEyeLib;
        private int miFishEyeCam;
        private float mfFishEyePan;
        private float mfFishEyeTilt;
        private byte[] mSrcBMPBytesSerial;
        private byte[] mDestBMPBytesSerial;
        private byte[] mDoDispVideoDestBMPBytes;
        private bool mbMegaPixelCamera;

        /// <summary>
        /// To show the time from the NVR rather than the local machine ISSUE No:260
        /// </summary>
        private long mlNvrTimeOffset;
        const string mKInvalidPicFrameStr = "Invalid picture frames found";
        const string mKInvalidThmbNailFrameStr = "Invalid thumbnail frames found";
        #endregion
        #region Properties
        [Category("Functionality"), Description("Gets or sets the Current Speed")]
        public int CURRSPEED
        {
            get
            {
                return miCurrSpeed;
            }
            set
            {
                // Only a real change reruns the mapping, so assigning the current level touches
                // neither SLEEP nor the speed box.
                if (miCurrSpeed != value)
                {
                    miCurrSpeed = value;
                    // SPEEDNORMAL falls to the default case, and so does any level outside -1 to
                    // 4, which therefore gets normal timing and the "Normal" label.
                    switch (value)
                    {
                        case SPEEDSLOW:
                            {
                                // Slow has the longest base value, 70, so SLEEP ends up at 70 * 30
                                // = 2100.
                                SLEEP = SLEEPSLOW;
                                mstrCurrSpeed = "Slow";
                                break;
                            }						// Sleep times are approx
                        default:
                            {
                                SLEEP = SLEEPNORMAL;
                                mstrCurrSpeed = "Normal";
                                break;
                            }
                        case SPEED2X:
                            {
                                SLEEP = SLEEP2X;
                                mstrCurrSpeed = "2X";
                                break;
                            }
                        case SPEED3X:
                            {
                                SLEEP = SLEEP3X;
                                mstrCurrSpeed = "3X";
                                break;
                            }
                        case SPEED4X:
                            {
                                // 4X and 5X share SLEEPFASTEST and differ only in their label, so
                                // both end with SLEEP = 5 * 30 = 150.
                                SLEEP = SLEEPFASTEST;
                                mstrCurrSpeed = "4X";
                                break;
                            }
                        case SPEED5X:
                            {
                                SLEEP = SLEEPFASTEST;
                                mstrCurrSpeed = "5X";
                                break;
                            }
                    }
                    // Scales the base value by 30. For example, 2X gives 16 * 30 = 480, and Normal
                    // gives 33 * 30 = 990.
                    SLEEP *= 30;
                    // The box index is the level plus one, so Slow (-1) selects item 0 and 3X (2)
                    // selects item 3. The count check skips any index past the last item, and
                    // equal indexes are not reassigned.
                    int iVal = miCurrSpeed + 1;
                    if (cmbSpeed.SelectedIndex != iVal && iVal < cmbSpeed.Items.Count)
                    {
                        cmbSpeed.SelectedIndex = iVal;
                    }
                }
            }
        }
        [Category("Functionality"), Description("Gets or sets the value Forward")]
        public bool FORWARD
        {
            get
            {
                return bForward;
            }
            set
            {
                // Acts only on a change. It flags bDirectionChanged and passes the new direction
                // to the container manager when one is set.
                if (bForward != value)
                {
                    bForward = value;
                    bDirectionChanged = true;
                    if (mobjContainerMgr != null)
                    {
                        mobjContainerMgr.FORWARD = value;
                    }
                }
            }
        }

        /// <summary>
        /// Prepends a zero to a number string whose value is below 10, the value of SLEEP3X. For
        /// example, "7" becomes "07" and "0" becomes "00", while "00" and values of 10 or more are
        /// returned unchanged. Int32.Parse throws on text that is not an integer.
        /// </summary>
        internal string appendZeroToInteger(string numberStr)
        {
            if (Int32.Parse(numberStr) < SLEEP3X && numberStr != "00")
                numberStr = '0' + numberStr;

            return numberStr;
        }
        [Category("Functionality"), Description("Gets or sets the value Pause")]
        public bool PAUSE
        {
            set
            {
                // This tests the new value, so bPlayingVideo follows the state being set.
                if (value.Equals(true))
                {
                    bPlayingVideo = false;
                }
                else
                {
                    bPlayingVideo = true;
                }
                // bPause changes under mOSecSync, and PulseAll then wakes every thread waiting on
                // that object, so a waiting thread can recheck the flag at once. bPlayingVideo is
                // set just before, outside the lock.
                lock (mOSecSync)
                {
                    bPause = value;
                    Monitor.PulseAll(mOSecSync);
                }
                return;
            }
            get
            {
                return bPause;
            }
        }

        [Category("Functionality"), Description("Show the next frame and pause")]
        public bool ShowNextFrame
        {
            get
            {
                return mbShowNextFrame;
            }
            set
            {
                // Setting true toggles PAUSE, so a running control pauses and a paused one
                // resumes. Setting false only stores the flag.
                mbShowNextFrame = value;
                if (mbShowNextFrame.Equals(true))
                {
                    // PAUSE is read before it is written, so the toggle depends on the pause state
                    // at the moment of the call.
                    if (PAUSE.Equals(false))
                    {
                        PAUSE = true;
                    }
                    else
                    {
                        PAUSE = false;
                    }
                }
            }
        }

        public bool SHOWLIVEVIDEO
        {
            get
            {
                return bShowLiveVideo;
            }
            set
            {
                bShowLiveVideo = value;
            }
        }
        public bool CANDISPSEC
        {
            set
            {
                // Uses the same lock-and-pulse pattern as PAUSE, so threads waiting on mOSecSync
                // wake each time this flag is set, even to its current value.
                lock (mOSecSync)
                {
                    bCanDispSec = value;
                    Monitor.PulseAll(mOSecSync);
                }
            }
            get
            {
                return bCanDispSec;
            }
        }
        [Category("Functionality"), Description("Gets or sets the value if the Current Second has been Displayed")]
        public bool FIN_DISP_SEC
        {
            set
            {
                // The event fires only when true is assigned. Assigning false just clears the
                // flag.
                bFinDispSec = value;
                if (value.Equals(true))
                {
                    OnFinDisplayingSec(this, value);
                }
            }
            get
            {
                return bFinDispSec;
            }
        }

        /// <summary>
        /// Plain accessors for bRaiseEventDispSec. They do not raise FinDisplayingSec themselves.
        /// </summary>
        [Category("Functionality"), Description("Gets the property if current second event needs to be fired")]
        public bool getRaiseEventForEverySecond()
        {
            return bRaiseEventDispSec;
        }
        [Category("Functionality"), Description("Sets the value if the Current Second has been Displayed and raise event for that")]
        public void setRaiseEventForEverySecond(bool value)
        {
            bRaiseEventDispSec = value;
        }

        [Category("Functionality"), Description("Gets or sets the error stream")]
        internal StreamWriter errorStreamWriter
        {
            get
            {
                return pSErrorData;
            }
            set
            {
                pSErrorData = value;
            }
        }
        #region Connection Related Properties
        [Category("Functionality"), Description("Gets or sets the Zerver IP")]
        public string ZerverIP
        {
            get
            {
                return psZerverIP;
            }
            set
            {
                psZerverIP = value;
            }
        }
        [Category("Functionality"), Description("Gets or sets the Camera Name")]
        public string CameraName
        {
            get
            {
                return psCameraName;
            }
            set
            {
                psCameraName = value;
            }
        }
        [Category("Functionality"), Description("Gets or sets the Camera Brand")]
        public string CameraBrand
        {
            get
            {
                return psCameraBrand;
            }
            set
            {
                psCameraBrand = value;
            }
        }
        [Category("Functionality"), Description("Gets or sets the Camera Index")]
        public int CamIndex
        {
            get
            {
                return piCamIndex;
            }
            set
            {
                piCamIndex = value;
            }
        }
        [Category("Functionality"), Description("Gets or sets the viewing frame rate")]
        public int ViewFR
        {
            get
            {
                return piViewFR;
            }
            set
            {
                piViewFR = value;
            }
        }
        [Category("Functionality"), Description("Gets or sets the PTZ type")]
        ePTZType PTZType
        {
            get
            {
                return piPTZType;
            }
            set
            {
                piPTZType = value;
            }
        }
        [Category("Functionality"), Description("Gets or sets the Click Enabled")]
        public bool ClickEnabled
        {
            get
            {
                return pbClickEnabled;
            }
            set
            {
                pbClickEnabled = value;
            }
        }
        [Category("Functionality"), Description("Gets or sets type of communication")]
        public bool Encrypted
        {
            get
            {
                return pbEncrypted;
            }
            set
            {
                pbEncrypted = value;
                if (value.Equals(true))
                {
                    msProtocolPrefix = HTTPS;
                }
                else
                {
                    msProtocolPrefix = HTTP;
                }
            }
        }
        [Category("Functionality"), Description("Gets or sets the UserName")]
        public string UserName
        {
            get
            {
                return psUserName;
            }
            set
            {
                psUserName = value;
            }
        }
        [Category("Functionality"), Description("Gets or sets the Password")]
        public string Password
        {
            get
            {
                return psPassword;
            }
            set
            {
                psPassword = value;
            }
        }
        #endregion

        public bool SyncPlayback
        {
            set
            {
                bSyncPlayback = value;
            }
            get
            {
                return bSyncPlayback;
            }
        }
        /// <summary>
        /// Reads and writes mLblStatus, which is a separate field from lblStatus.
        /// </summary>
        public Color StatusLblBackColor
        {
            set
            {
                mLblStatus.BackColor = value;
            }
            get
            {
                return mLblStatus.BackColor;
            }
        }
        public BorderStyle StatusLblBorderStyle
        {
            set
            {
                mLblStatus.BorderStyle = value;
            }
            get
            {
                return mLblStatus.BorderStyle;
            }
        }
        // Private variables for the properties
        private string psZerverIP;
        private string psCameraName;
        private string psCameraBrand;
        private int piCamIndex;
        private int piViewFR;
        private bool pbClickEnabled;
        private bool pbEncrypted;
        private string psUserName;
        private Label mLblStatus;
        private string psPassword;
        private bool bSyncPlayback;


        int miDragStartX;
        int miDragStartY;
        int miDragEndX;
        int miDragEndY;

        private DateTime mdtCurrDispTime;
        private bool bSelected;
        private short piTheme;

        public short THEME
        {
            get
            {
                return piTheme;
            }
            set
            {
                short theme = value;
                // Case 1 matches STEELGRAY and case 2 matches AQUABLUE, and images 0 and 1 of
                // imgListColors are their status-bar and toolbar backgrounds. Any other value
                // changes no colors, but the thumbnail panel and status label still copy the
                // control's back color, and the value is still stored. The ImageList indexer
                // throws if those images are missing.
                switch (theme)
                {
                    case 1: //STEELGRAY
                        {
                            this.BackColor = Color.FromArgb(224, 224, 224);
                            panelStatusBar.BackColor = Color.LightGray;
                            panelStatusBar.BackgroundImage = imgListColors.Images[0];
                            panelToolBar.BackColor = Color.LightGray;
                            panelToolBar.BackgroundImage = imgListColors.Images[0];
                            break;
                        }
                    case 2: //AQUABLUE
                        {
                            this.BackColor = Color.FromArgb(224, 224, 224);
                            panelStatusBar.BackColor = Color.Navy;
                            panelStatusBar.BackgroundImage = imgListColors.Images[1];
                            panelToolBar.BackColor = Color.Navy;
                            panelToolBar.BackgroundImage = imgListColors.Images[1];
                            break;
                        }
                }
                mPicThumbNail.BackColor = this.BackColor;
                StatusLblBackColor = this.BackColor;
                piTheme = value;
            }
        }

        public DateTime CURR_DISP_TIME
        {
            get
            {
                return mdtCurrDispTime;
            }
            set
            {
                mdtCurrDispTime = value;
            }
        }
        public bool SELECTED
        {
            get
            {
                return bSelected;
            }
            set
            {
                bSelected = value;
                // When selected, the status bar uses image 2 for STEELGRAY or image 3 otherwise.
                // When not selected, it uses image 0 or 1. Any theme other than STEELGRAY, NONE
                // included, gets the AQUABLUE images.
                if (bSelected.Equals(true))
                {
                    int iTheme = this.THEME;
                    if (iTheme.Equals(STEELGRAY))
                    {
                        panelStatusBar.BackgroundImage = imgListColors.Images[2];
                    }
                    else
                    {
                        panelStatusBar.BackgroundImage = imgListColors.Images[3];
                    }
                }
                else
                {
                    if (THEME.Equals(STEELGRAY))
                    {
                        panelStatusBar.BackgroundImage = imgListColors.Images[0];
                    }
                    else
                    {
                        panelStatusBar.BackgroundImage = imgListColors.Images[1];
                    }
                }
            }

        }

        public bool PlayingVideo
        {
            get
            {
                return bPlayingVideo;
            }
        }
        private bool UseImgAccl
        {
            get
            {
                return mbUseIntelLib;
            }
            set
            {
                // Every set, even to the same value, calls allocateMemoryForDecoding(true).
                mbUseIntelLib = value;
                allocateMemoryForDecoding(true);
            }
        }
        public int FishEyeCam
        {
            get
            {
                return miFishEyeCam;
            }
            set
            {
                try
                {
                    miFishEyeCam = value;
                    // Horizontal and dome fisheye first turn off image acceleration, which reruns
                    // allocation. They then reset the LS record, set its dome flag and icon, hide
                    // the thumbnail and set mbFirstFishEyeCall.
                    if ((miFishEyeCam.Equals(HORIZ_FISHEYE)) || (miFishEyeCam.Equals(DOME_FISHEYE)))
                    {
                        UseImgAccl = false;
                        LS_Reset(miUniqueIdForLS);
                        if (miFishEyeCam.Equals(HORIZ_FISHEYE))
                        {
                            btnFishEye.Image = imgListIcons.Images[ICON_HORIZ_FISHEYE];
                            LS_SetCameraIsDome(miUniqueIdForLS, false);
                        }
                        else
                        {
                            btnFishEye.Image = imgListIcons.Images[ICON_DOME_FISHEYE];
                            LS_SetCameraIsDome(miUniqueIdForLS, true);

                        }
                        showThumbnail(false);
                        mbFirstFishEyeCall = true;
                    }
                    else
                    {
                        // NO_FISHEYE or any other value only swaps the icon. It leaves UseImgAccl
                        // and the LS record as they were.
                        btnFishEye.Image = imgListIcons.Images[ICON_NOFISHEYE];
                    }
                }
                catch (Exception e)
                {
                    // Any exception is logged and swallowed, including DllNotFoundException when
                    // the native library cannot be loaded. miFishEyeCam keeps the new value even
                    // if a later step failed.
                    logError(e.ToString());
                }
            }
        }

        public int FishEyeViewMode
        {
            get
            {
                return mfFishEyeViewMode;
            }
            set
            {
                mfFishEyeViewMode = value;
            }
        }
        public float FishEyePan
        {
            get
            {
                return mfFishEyePan;
            }
            set
            {
                mfFishEyePan = value;
            }
        }
        public float FishEyeTilt
        {
            get
            {
                return mfFishEyeTilt;
            }
            set
            {
                mfFishEyeTilt = value;
            }
        }
        public float FishEyeZoom
        {
            get
            {
                return mfFishEyeZoom;
            }
            set
            {
                mfFishEyeZoom = value;
            }
        }
        public bool MegaPixelCamera
        {
            get
            {
                return mbMegaPixelCamera;
            }
            set
            {
                mbMegaPixelCamera = value;
            }
        }
        #endregion
        #region Other Properties
        public int FPSLimit
        {
            get
            {
                return miFpsLimit;
            }
            set
            {
                miFpsLimit = value;
            }
        }
        private bool mbDownsample;
        /// <summary>
        /// May be null. FORWARD checks it before passing the direction on.
        /// </summary>
        private containerMgr mobjContainerMgr;
        /// <summary>
        /// These flags are volatile, so a read on one thread sees another thread's latest write
        /// without a lock.
        /// </summary>
        private volatile bool mbEndTimeReached;
        internal volatile bool bAbortDisplayThread;
        private volatile bool bIsDisplayThreadAlive;


        public bool IsDownsample
        {
            get
            {
                return mbDownsample;
            }
            set
            {
                mbDownsample = value;
            }
        }
        public int DownsampleWidth
        {
            get
            {
                return miDownsampleWidth;
            }
            set
            {
                miDownsampleWidth = value;
            }
        }
        #endregion
        #region Custom Events

        [Description("Fires when the current sec has been displayed")]
        [Category("Custom")]
        public event FinDispSecHandler FinDisplayingSec;
        /// <summary>
        /// Always passes true to handlers, whatever value1 holds. The null check skips the call
        /// when no handler is attached.
        /// </summary>
        protected virtual void OnFinDisplayingSec(object sender, bool value1)
        {
            // Invokes the delegates. 
            if (FinDisplayingSec != null)
                FinDisplayingSec(sender, true);
        }

        [Description("Fires when a Button is pressed")]
        [Category("Custom")]
        public event Button_MouseDownHandler Button_MouseDown;
        [Description("Fires when the mouse is down in the Playback Control")]
        [Category("Custom")]
        public event System.EventHandler StreamingPbControl_MouseDown;
        [Description("Fires when the mouse enters  the Playback Control")]
        [Category("Custom")]
        public event System.EventHandler StreamingPbControl_MouseEnter;
        [Description("Fires when the mouse leaves Playback Control")]
        [Category("Custom")]
        public event System.EventHandler StreamingPbControl_MouseLeave;
        [Description("Fires when the Playback thread has reached the endtime")]
        [Category("Custom")]
        public event PbThread_EndDownHandler PbThread_End;
        #endregion

        #region Constructor & Destructor
        /// <summary>
        /// Runs on the finalizer thread when the control is collected, and calls stopPlayback
        /// there.
        /// </summary>
        ~PelreTec()
        {
            stopPlayback();
        }
        #endregion
    }
}
