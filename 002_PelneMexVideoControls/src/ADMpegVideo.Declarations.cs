/*
 * Holds the declarations and host-facing properties of a Windows Forms user control that shows
 * live and recorded video. They cover timing and speed constants, native imports for bitmap
 * copying, fisheye processing and JPEG decoding, and the fields that the display, fetch and
 * decoding threads share. Flags that waiting threads read, such as pause and per-second display,
 * are written under the mOSecSync lock and followed by Monitor.PulseAll, so blocked waiters wake
 * and re-check them. The speed, theme, selection and fisheye setters push each new value straight
 * into child controls or the native processing record. Those setters therefore rely on the
 * controls and the record already existing.
 */
namespace PelneMex.VideoControls
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Net;
    using System.Runtime.InteropServices;
    using System.Threading;
    using System.Timers;
    using System.Windows.Forms;
    using JaldeVan;
    using Mivibex.VxPlayListLib;
    
    public partial class ADMpegVideo : UserControl
    {
        #region Constants
        /// <summary>
        /// Timeouts and intervals in this region are in milliseconds, as the TIMEOUT5SEC = 5000 and
        /// TIMEOUT15SEC = 15000 pairs show.
        /// </summary>
        private const int SERVERTIMEOUT = 30000;
        private const int RESPTIMEOUT = 8000;
        private const int TIMEOUT5SEC = 5000;
        private const int TIMEOUT15SEC = 15000;
        /// <summary>
        /// Each header prefix includes the space after the colon, so the header value starts
        /// exactly at prefix.Length.
        /// </summary>
        private const string CONTENT_LENGTH_HEADER_PREFIX = "Content-Length: ";
        private const string PRAGMA_HEADER_PREFIX = "Pragma: ";
        private const string HTTP = "http://";
        private const string HTTPS = "https://";
        private const int THUMBNAIL_SIZE_RATIO = 5;
        private const int ADSTEPVALUE = 20;
        private const int MEANVALUE = 50;
        private const int PTZINTERVAL = 500;
        private const String MOVELEFT = "LEFT";
        private const String MOVERIGHT = "RIGHT";
        private const String MOVEUP = "UP";
        private const String MOVEDOWN = "DOWN";
        private const String ZOOMIN = "ZIN";
        private const String ZOOMOUT = "ZOUT";
        private const int PREBUFFERSIZE = 1800;
        /// <summary>
        /// Speed codes run from -1 (slow) to 4 (5X). CURRSPEED adds one to a code to get its item
        /// in cmbSpeed, so slow is item 0 and 5X is item 5.
        /// </summary>
        private const int SPEEDSLOW = -1;
        private const int SPEEDNORMAL = 0;
        private const int SPEED2X = 1;
        private const int SPEED3X = 2;
        private const int SPEED4X = 3;
        private const int SPEED5X = 4;
        /// <summary>
        /// Base sleep values for each speed. CURRSPEED multiplies the chosen one by 30, giving 2100
        /// for slow, 990 for normal, 480 for 2X, 300 for 3X and 150 for both 4X and 5X.
        /// </summary>
        private const int SLEEPSLOW = 70;
        private const int SLEEPNORMAL = 33;
        private const int SLEEP2X = 16;
        private const int SLEEP3X = 10;
        private const int SLEEPFASTEST = 5;

        /// <summary>
        /// Increments rise with speed: 1 for both slow and normal, then 2, 3 and 4 for the faster
        /// levels.
        /// </summary>
        private const int FRAMEINC_SLOW = 1;
        private const int FRAMEINC_NORMAL = 1;
        private const int FRAMEINC_2X = 2;
        private const int FRAMEINC_3X = 3;
        private const int FRAMEINC_FASTEST = 4;

        private const int PRAGMA_TIME = 0;
        private const int PRAGMA_SEQ = 1;
        private const int PRAGMA_COPIES = 2;
        private const int SLEEP1MSEC = 1;
        private const int SLEEP3MSEC = 3;
        private const int SLEEP5MSEC = 5;
        /// <summary>
        /// Status prefixes end in a space or ": " so that a time or detail can be appended
        /// directly.
        /// </summary>
        private const string DISPLAYING = "Playing back: ";
        private const string REVERSE = "Reverse: ";
        private const string STOPPED = "Ready ";
        private const string PAUSED = "Paused: ";

        /// <summary>
        /// Theme codes accepted by THEME. Only STEELGRAY and AQUABLUE change the panel colours and
        /// images; NONE leaves them as they are.
        /// </summary>
        private const short NONE = 0;
        private const short STEELGRAY = 1;
        private const short AQUABLUE = 2;

        
        private const String ARECONT = "arecont";
        private const String IQEYE = "iqeye";
        private const string VZ_DEMO_CAM = "vz";

        private const int BMP_MAGIC_COOKIE = 19778;
        private const int BMPFILE_HEADERLEN = 14;

        /// <summary>
        /// Pan and tilt bounds for fisheye views. The FishEyePan and FishEyeTilt setters below
        /// store values without checking them against these bounds.
        /// </summary>
        private const int FISHEYE_FLOOR_PAN = -360;
        private const int FISHEYE_CEIL_PAN = 360;
        private const int FISHEYE_FLOOR_TILT = -118;
        private const int FISHEYE_CEIL_TILT = 118;

        /// <summary>
        /// Values accepted by FishEyeCam. Only HORIZ_FISHEYE and DOME_FISHEYE switch the control
        /// into fisheye processing; any other number takes the same branch as NO_FISHEYE.
        /// </summary>
        private const int NO_FISHEYE = 0;
        private const int HORIZ_FISHEYE = 1;
        private const int DOME_FISHEYE = 2;

        /// <summary>
        /// The defaults differ by mount. A horizontal view starts level at tilt 0 and a dome view
        /// starts tilted to -60; both start at pan 0 with zoom 0.5.
        /// </summary>
        private const float DEF_FISHEYE_PAN = 0.0F;
        private const float DEF_HORIZ_FISHEYE_TILT = 0.0F;
        private const float DEF_DOME_FISHEYE_TILT = -60F;

        private const float DEF_FISHEYE_ZOOM = 0.5f;

        /// <summary>
        /// Indexes into imgListIcons for the fisheye button image. They match the NO, HORIZ and
        /// DOME codes one to one, so imgListIcons must hold at least three images.
        /// </summary>
        private const int ICON_NOFISHEYE = 0;
        private const int ICON_HORIZ_FISHEYE = 1;
        private const int ICON_DOME_FISHEYE = 2;

        private const short VZ_TIME_FORMAT = 0;
        /// <summary>
        /// Limits for stream loading and reconnection. The timeout and interval values are in
        /// milliseconds, and the MAX_ values count checks, failures or attempts.
        /// </summary>
        private const int LOAD_STREAM_WAIT_TIMEOUT = 3000;
        private const int MAX_CHECKS_FOR_LOAD_STREAM = 20;
        private const int MAX_CHECKS_FOR_STREAM_LOAD_LOCK = 15;
        private const int MAX_STREAM_LOAD_FAILURES = 3;

        private const int RETRY_INTERVAL_ON_STREAM_LOAD_FAILURE = 5000; 
        private const int LIVE_VIEW_HEALTH_CHECK_INTERVAL = 5000;
        private const int MIN_NUM_DECODED_FRAMES_BEFORE_RECONNECT = 5;

        private const int MAX_RECONNECTION_ATTEMPTS = 1000000;
        private const string CONNECTION_FAILURE_TEXT = "Fetch request failed. Reconnecting...";
        private const string CONNECTION_DELAY_TEXT = "Reconnecting...";

        /// <summary>
        /// THREAD_NAME_FOR_PLAYBACK_DISPLAY is a thread name, which shows in debuggers and makes
        /// the playback display thread easy to find.
        /// </summary>
        private const int LIVE_VIDEO_DECODING_THREAD_TIMEOUT = 2000;
        private const int DISPLAY_THREAD_WAIT_TIMEOUT = 10;
        private const string THREAD_NAME_FOR_PLAYBACK_DISPLAY = "dispVideoMultiBuffThread";
        /// <summary>
        /// MODULE_NAME is internal so that other classes in the assembly can tag logged errors the
        /// same way the FishEyeCam setter does with logError.
        /// </summary>
        internal const string MODULE_NAME = "WeldeTec";

        private const int CLIENTTYPE_NORESPONSE = 0;
        #endregion

        private const String mKInvalidPicFrameStr = "Invalid picture frames found";
        private const String mKInvalidThmbNailFrameStr = "Invalid thumbnail frames found";

        #region EventHandler
        
        /// <summary>
        /// Both events carry plain EventArgs, so subscribers get nothing beyond the sender and must
        /// read any state from the control itself.
        /// </summary>
        public event EventHandler<System.EventArgs> OnStopVideoDuringReconnect;
        public event EventHandler<System.EventArgs> OnSetStatusMsg;

        #endregion

        #region DLL Imports

        /// <summary>
        /// Copies a bitmap from the specified device context
        /// </summary>
        /// <param name="hdcDest">IntPtr--->Points to destination device context</param>
        /// <param name="nXDest">int---->The leftmost x-coordinate of the destination rectangle</param>
        /// <param name="nYDest">int---->The topmost y-coordinate of the destination rectangle</param>
        /// <param name="nWidth">int---->The width of the source and destination rectangles</param>
        /// <param name="nHeight">int---->The height of the source and the destination rectangles</param>
        /// <param name="hdcSrc">IntPtr--->Handle to the source device context</param>
        /// <param name="nXSrc">int----->The leftmost x-coordinate of the source rectangle</param>
        /// <param name="nYSrc">int---->The topmost y coordinate of the source rectangle</param>
        /// <param name="dwRop">int---->The raster-operation code</param>
        /// <returns>True if the function succeeds.</returns>
        [DllImport("gdi32.dll")]
        internal static extern bool BitBlt(IntPtr hdcDest, int nXDest, int nYDest, int nWidth,
           int nHeight, IntPtr hdcSrc, int nXSrc, int nYSrc, int dwRop);

        /// <summary>
        /// Every fisheye support entry point except LS_CreateSourceRecord and
        /// LS_CalculateSerializedBitmapSize takes a record id as guid. The FishEyeCam setter passes
        /// miUniqueIdForLS, and LS_CreateSourceRecord returns a new id, or -1 on error.
        /// </summary>
        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_Reset(int guid);

        [DllImport("LSDotNetSupport.dll")]
        internal static extern bool LS_SetPTZ(int guid, double pan, double tilt, double zoom, bool update);

        /// <summary>
        /// The source and destination bitmaps cross as raw IntPtr values. Any managed buffer behind
        /// them must stay at a fixed address and remain alive for the whole native call.
        /// </summary>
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

        /// <summary>
        /// The result depends only on width, height and depth, not on a record, so this call needs
        /// no guid.
        /// </summary>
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

        /// <summary>
        /// Creates a source 
        /// </summary>
        /// <returns>The GUID created or -1 if error</returns>
        [DllImport("LSDotNetSupport.dll")]
        internal static extern int LS_CreateSourceRecord();

        /// <summary>
        /// BmpSize is passed by ref, so C# requires it to be assigned before the call, and the
        /// native side can write a new value back into it.
        /// </summary>
        [DllImport("TridentImgAccl.dll")]
        internal static extern int JpegToBitmap(IntPtr ipJpegPtr, int ipJpegBufferSize, IntPtr ipBitmapPtr, ref int BmpSize, int destWidth, int destHeight);
        #endregion

        #region Private Members

        private string msUrl;
        private string msLiveUrl;
        private bool mbShowProgressUpdate;
        /// <summary>
        /// These fields only hold references to threads. A non-null field does not show that its
        /// thread is still running.
        /// </summary>
        private Thread mTDisplayThread;
        private Thread mTDispLiveThread;
        private Thread mTFetchLiveThread;
        private Thread mTTouchLiveUIDThread;
        private Thread mTDispSyncThread;
        private Thread mTFetchSyncThread;
        private Thread mTConnectProgressThread;
        private Thread mTStopLiveDecodingThread;
        
        private byte[] mbyteCurrentImageBytes;
        private byte[] mbyteCurrLiveImgBytes;
        private Random mRRandom;
        private ServicePoint mServicePoint;
        private ulong mulUID;
        private bool mbMouseWasDragged;
        private Graphics mGVideoGraphics;
        private Graphics mGThumbnailGraphics;
        private Pen mPDragRectPen;
        private Pen mPThumbnailMarkRectPen;
        private bool mbWasPreviouslyStarted;
        /// <summary>
        /// Because the digital-zoom and thumbnail-mark values are public fields, host code can
        /// write them directly, and no setter runs to react to the change.
        /// </summary>
        public float mfDZoomValue;
        public float mfDZoomRectWidth;
        public float mfDZoomRectHeight;
        public float mfDZoomRectTLX;
        public float mfDZoomRectTLY;
        public float mfThumbnailMarkTLX;
        public float mfThumbnailMarkTLY;
        public float mfThumbnailMarkBRX;
        public float mfThumbnailMarkBRY;

        /// <summary>
        /// The lock objects in this block are only declared here. Each must be assigned before any
        /// lock on it, because lock on a null reference throws ArgumentNullException.
        /// </summary>
        internal Object mOImageSync;
        internal Object mOLiveImgSync;
        private bool mbLiveImgAvailable;
        private bool mbImageAvailable;
        private Object mOImageSync1;

        private bool mbFetchBufferRead;
        private Object mExportVideoSync;
        private Object mOSecSync;
        
        internal bool mIsDecoding;
        internal Object mODecodeSync;

        internal int mStartSec;
        internal bool mIsDecoderStopped;
        internal Object mOLoadStream;

        private eSTREAM_LOAD_STATUS mIsLiveStreamLoaded;
        
        /// <summary>
        /// volatile makes each read of this flag see the latest write from another thread, so a
        /// loop polling it can stop without taking a lock.
        /// </summary>
        internal volatile bool mAbortLiveStreamLoadThread;
        internal Object mOLiveDisplaySync;

        /// <summary>
        /// The CANDISPSEC and PAUSE setters write bCanDispSec and bPause under mOSecSync.
        /// bFinDispSec and bPlayingVideo are written by their setters without a lock.
        /// </summary>
        private bool bCanDispSec;
        private bool bFinDispSec;
        private bool bPause;
        private bool bPlayingVideo;
        private int miCurrSpeed;
        /// <summary>
        /// FORWARD sets bDirectionChanged whenever the direction actually flips. None of the
        /// setters shown here clears it again.
        /// </summary>
        private bool bDirectionChanged = false;
        private bool bShowLiveVideo = false;

        internal DateTime mdtFileTime;
        internal DateTime mdtCurrFetchTime;

        /// <summary>
        /// ShowNextFrame and ShowNextSecond store these flags. Setting either one to true also
        /// toggles PAUSE.
        /// </summary>
        private bool mbShowNextFrame;
        private bool mbShowNextSec;

        private Image mBMImageBuffer;
        private Image mBMLiveImageBuffer;
        private System.Timers.Timer TimerPTZ;
        private bool mbShowHoverToolbar;

        private int miYear = 0;
        private int miMonth = 0;
        private int miDay = 0;
        private int miHour = 0;
        private int miMin = 0;
        private int miStartSec = 0;

        /// <summary>
        /// mbEndTimeSet tells an unset end time apart from the default DateTime value that
        /// mdtEndTime holds until it is assigned.
        /// </summary>
        private DateTime mdtEndTime;
        private bool mbEndTimeSet = false;

        private int iDrawAreaHeight;
        private bool mAlertTextVisible;
        private StringFormat mDrawFormat;
        private Point mStartLoc;
        private Size mRectSize;
        private System.Drawing.Font mAlertFont;
        private System.Drawing.SolidBrush mAlertBrush;
        private Color mAlertColor;
        private Rectangle mAlertRect;
        private string mAlertText;

        private byte[] mDispVideoBMPBytes;
        private byte[] mThumnailBMPBytes;
        /// <summary>
        /// mbUseIntelLib backs UseImgAccl; assigning the field directly skips the memory
        /// reallocation that the property setter performs.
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

        private long mlVZTimeOffset;

        private bool mbDownsample;
        internal containerMgr mobjContainerMgr;

        private bool mbEndTimeReached;

        private VZCGIControl mObjCgiCtrl;
        /// <summary>
        /// A GCHandle keeps its target reachable until Free is called, so each of these handles
        /// needs exactly one Free when it is replaced or no longer used.
        /// </summary>
        private GCHandle gcLocalImgBytes;
        private GCHandle gcbmpBytes;

        private bool mIsDisplayThreadSleeping;

        //RTSP realated
        private System.Timers.Timer mRTSPStreamLoadTimer;
        /// <summary>
        /// System.Timers.Timer raises Elapsed on a thread-pool thread unless SynchronizingObject is
        /// set, so handlers for these timers cannot touch child controls directly.
        /// </summary>
        private System.Timers.Timer mLiveViewHealthTimer;
        private int mNumStreamLoadChecks;
        private bool mUDPInterruptCBSet;
        private bool mDecoderFileParsed;
        private int mDecodedFrameTempCtr;
        private string mRTSPUrl;
        private string mCurrRTSPUrl;
        private int mNumRTSPReconnectionAttempts;
        private int mNumSuccessfulRTSPConnectionAttempts;
        private bool mReconnectionInProgress;

        private bool mVideoStoppedDuringNVRReconnection;
        private int mNumChecksStreamLoadLock = 0;
        private bool mPlayVideoDuringNVRReconnection;
        private Thread mStopLiveDuringNVRReconnectHandlerThread;

        //Playback related
        internal VxPlayList mPlayList;
        private bool mRetryOnStreamLoadFailure;
        private int mNumStreamLoadFailures;

        private System.IO.StreamWriter pSErrorData;
        private bool bRaiseEventDispSec;

        #endregion

        #region Live Video Members

        //Live video
        private volatile bool mVideoStopped;
        private volatile bool mAllowLiveStreaming;
        private bool mStopLiveDisplay;
        private bool mStopDecoderThreadEnabled;

        #endregion

        #region Player Mode

        private PelneMex.CommonLib.PlayerMode mbPlayerMode;

        #endregion

        #region Controls

        /// <summary>
        /// The THEME, SELECTED, SHOWPBCTRLS, PTZType and CURRSPEED setters write to several of
        /// these child controls directly, so those setters must not run before the controls exist.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ProgressBar mPBConnectionProgress;
        private System.Windows.Forms.Label lblTime;
        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.Button btnHide;
        private System.Windows.Forms.GroupBox grpBoxExportISO;
        private System.Windows.Forms.Button btnGo;
        private System.Windows.Forms.Label lblColon;
        private System.Windows.Forms.ComboBox cmbMinIso;
        private System.Windows.Forms.ComboBox cmbHourIso;
        private System.Windows.Forms.Label lblStartAt;
        private System.Windows.Forms.ComboBox cmMinIso;
        private System.Windows.Forms.Label lblExport;
        private System.Windows.Forms.ComboBox cmbSpeed;
        private System.Windows.Forms.Button btnForward;
        private System.Windows.Forms.Button btnReverse;
        private System.Windows.Forms.Label lblColon1;
        private System.Windows.Forms.ComboBox cmbMin;
        private System.Windows.Forms.ComboBox cmbHour;
        private System.Windows.Forms.Button btnPause;
        private System.Windows.Forms.Button btnPlay;
        private System.Windows.Forms.Button btnSearch;
        private System.Windows.Forms.DateTimePicker dtTimePickStartDate;
        private System.Windows.Forms.Button btnViewSnapShots;
        private System.Windows.Forms.Panel panelSearch;
        private System.Windows.Forms.Panel panelPlayControls;
        private System.Windows.Forms.Button btnToggle;
        private System.Windows.Forms.Panel panelToolBar;
        private System.Windows.Forms.Panel panelStatusBar;
        private System.Windows.Forms.Button btnSync;
        private System.Windows.Forms.Button btnLiveVideo;
        private System.Windows.Forms.ImageList imgListColors;
        private System.Windows.Forms.Panel panelTop;
        private System.Windows.Forms.Panel panelISOControl;
        private System.Windows.Forms.Button btnISO;
        private System.Windows.Forms.Panel mPicThumbNail;
        private System.Windows.Forms.Button btnStop;
        private System.Windows.Forms.Button btnFishEye;
        private System.Windows.Forms.ToolTip toolTipStrPb;
        private System.Windows.Forms.Button btnPrint;
        internal VEMpeg4DecoderCtrl veMpeg4DecoderCtrl1;
        private com.mivibex.Download.MivibexRecorder MPEGFileDwnld;
        private System.Windows.Forms.ImageList imgListIcons;

        #endregion

        #region Private Properties

        /// <summary>
        /// psNvrIP backs both NvrIP and ZerverIP, so setting either property changes the value both
        /// return.
        /// </summary>
        private string psNvrIP;
        private string psCameraName;
        private string psCameraBrand;
        private int piCamIndex;
        private int piViewFR;
        
        //Communication
        private bool pbClickEnabled;
        private bool pbEncrypted;
        private string psUserName;
        private System.Windows.Forms.Label mLblStatus;
        private string psPassword;
        private bool bSyncPlayback;
        
        private int miDragStartX;
        private int miDragStartY;
        private int miDragEndX;
        private int miDragEndY;
        private DateTime mdtCurrDispTime;
        private bool bSelected;
        #endregion

        #region Members
        private bool mAbortPlayback;
        /// <summary>
        /// volatile lets threads still running during disposal see this flag promptly without
        /// taking a lock.
        /// </summary>
        private volatile bool mIsDisposing;

        internal ePLAYBACK_ABORT eAbortCause;
        #endregion

        #region Playback mode Control Properties/Methods

        /// <summary>
        /// A new code is stored, picks a base sleep and a label, has the sleep scaled by 30, and
        /// moves cmbSpeed to the matching item. For example, 2 (SPEED3X) gives SLEEP 10 × 30 = 300,
        /// the label "3X" and index 3. An unlisted code such as 7 falls to the default branch:
        /// SLEEP 990 and the label "Normal". Its index 8 only reaches cmbSpeed if the list has more
        /// than eight items.
        /// </summary>
        [Category("Functionality"),
        Description("Gets or sets the Current Speed")]
        public int CURRSPEED
        {
            get
            {
                return miCurrSpeed;
            }
            set
            {
                // To avoid extra method calls. Ex. Changing from 1S to 2S. Method should not be called twice.
                if (miCurrSpeed != value)
                {
                    miCurrSpeed = value;
                    switch (value)
                    {
                        #region Updating sleep for setting speed
                        case SPEEDSLOW:
                            SLEEP = SLEEPSLOW;
                            mstrCurrSpeed = "Slow";
                            break;
                        // Although default is written before the other cases, C# matches case
                        // labels regardless of order. Only 0 and codes without their own case land
                        // here.
                        default:
                            SLEEP = SLEEPNORMAL;
                            mstrCurrSpeed = "Normal";
                            break;
                        case SPEED2X:
                            SLEEP = SLEEP2X;
                            mstrCurrSpeed = "2X";
                            break;
                        case SPEED3X:
                            SLEEP = SLEEP3X;
                            mstrCurrSpeed = "3X";
                            break;
                        case SPEED4X:
                            SLEEP = SLEEPFASTEST;
                            mstrCurrSpeed = "4X";
                            break;
                        case SPEED5X:
                            SLEEP = SLEEPFASTEST;
                            mstrCurrSpeed = "5X";
                            break;
                        #endregion
                    }

                    // Scaling happens once, after the switch, so each branch only picks a base
                    // value. For example, SPEED2X gives 16 × 30 = 480.
                    SLEEP = SLEEP * 30;
                    int index = miCurrSpeed + 1; // 0 - speedslow, 1 - speednormal, 2 - 2x, 3- 3x, 4 - 4x, 5 - 5x

                    // Updating only when the value from the host app is different.
                    // Extra check for combobox upper limit
                    if (cmbSpeed.SelectedIndex != index && (index) < cmbSpeed.Items.Count)
                    {
                        cmbSpeed.SelectedIndex = index;
                    }
                }
            }
        }

        /// <summary>
        /// Only a real change updates bForward, sets bDirectionChanged and passes the direction on
        /// to mobjContainerMgr. When no container manager exists yet, the direction is kept locally
        /// only.
        /// </summary>
        [Category("Functionality"),
        Description("Gets or sets the value Forward")]
        public bool FORWARD
        {
            get
            {
                return bForward;
            }
            set
            {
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
        #endregion

        #region Public Properties

        /// <summary>
        /// Pads single-digit numbers to two characters: "7" becomes "07" and "0" becomes "00",
        /// while the literal "00" is returned unchanged. Int32.Parse throws on null or non-numeric
        /// text, so callers must pass digits.
        /// </summary>
        internal String appendZeroToInteger(String numberStr)
        {
            if (Int32.Parse(numberStr) < 10 && numberStr != "00")
            {
                numberStr = "0" + numberStr;
            }

            return numberStr;
        }

        /// <summary>
        /// Gets or sets the value Pause
        /// </summary>
        [Category("Functionality"),
        Description("Gets or sets the value Pause")]
        public bool PAUSE
        {
            get
            {
                return bPause;
            }
            set
            {
                // bPlayingVideo always becomes the opposite of the new pause value, and the
                // PlayingVideo property reports it. It is set before the lock is taken.
                if (value.Equals(true)) // App is paused
                {
                    bPlayingVideo = false;
                }
                else
                {
                    bPlayingVideo = true;
                }
                // bPause is changed inside the lock and pulsed before the lock is released. This
                // wakes every thread blocked in Monitor.Wait on mOSecSync so it re-checks the
                // flag. Without the pulse, a waiter would stay blocked until another pulse arrives
                // or its wait times out.
                lock (mOSecSync)
                {
                    bPause = value;
                    Monitor.PulseAll(mOSecSync);
                }
            }
        }

        /// <summary>
        /// Show the next frame or pause
        /// </summary>
        [Category("Functionality"),
        Description("Show the next frame and pause")]
        public bool ShowNextFrame
        {
            get
            {
                return mbShowNextFrame;
            }
            set
            {
                // The value is stored first. True toggles PAUSE: playback that is running gets
                // paused, and playback that is paused resumes. False only stores the flag. Setting
                // true twice in a row therefore pauses and then resumes.
                mbShowNextFrame = value;

                if (mbShowNextFrame.Equals(true))
                {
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

        /// <summary>
        /// Show the next second or pause
        /// </summary>
        [Category("Functionality"),
        Description("Show the next Second and pause")]
        public bool ShowNextSecond
        {
            get
            {
                return mbShowNextSec;
            }
            set
            {
                // Follows the same toggle rule as ShowNextFrame: true flips PAUSE and false only
                // stores the flag.
                mbShowNextSec = value;

                if (mbShowNextSec.Equals(true))
                {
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


        /// <summary>
        /// Only stores the flag; this setter does not start or stop any stream itself.
        /// </summary>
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
            get
            {
                return bCanDispSec;
            }
            set
            {
                // Uses the same lock-and-pulse pattern as PAUSE, so threads waiting on mOSecSync
                // wake and see the new bCanDispSec.
                lock (mOSecSync)
                {
                    bCanDispSec = value;
                    Monitor.PulseAll(mOSecSync);
                }
            }
        }

        /// <summary>
        /// Gets or sets the value if the Current Second has been Displayed
        /// </summary>
        [Category("Functionality"),
        Description("Gets or sets the value if the Current Second has been Displayed")]
        public bool FIN_DISP_SEC
        {
            get
            {
                return bFinDispSec;
            }
            set
            {
                // Storing false raises nothing. Storing true raises FinDisplayingSec on the
                // setter's own thread with the current CURR_DISP_TIME, so CURR_DISP_TIME must be
                // updated before this flag is set.
                bFinDispSec = value;
                if (value.Equals(true))
                {
                    OnFinDisplayingSec(this, CURR_DISP_TIME);
                }
            }
        }

        /// <summary>
        /// A getter and setter written as methods rather than a property; they only read and store
        /// bRaiseEventDispSec.
        /// </summary>
        [Category("Functionality"),
        Description("Gets the property if current second event needs to be fired")]

        public bool getRaiseEventForEverySecond()
        {
            return bRaiseEventDispSec;
        }

        [Category("Functionality"),
        Description("Sets the value if the Current Second has been Displayed and raise event for that")]
        public void setRaiseEventForEverySecond(bool value)
        {
            bRaiseEventDispSec = value;
        }

        /// <summary>
        /// Assigning replaces the pSErrorData reference; the setter does not close or flush the
        /// writer it replaces.
        /// </summary>
        [Category("Functionality"),
        Description("Gets or sets the error stream")]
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

        [Category("Functionality"),
        Description("Gets or sets the Nvr IP")]
        public string NvrIP
        {
            get { return psNvrIP; }
            set { psNvrIP = value; }
        }

        /// <summary>
        /// Reads and writes the same psNvrIP field as NvrIP.
        /// </summary>
        [Category("Functionality"),
        Description("Gets or sets the Nvr IP")]
        public string ZerverIP
        {
            get { return psNvrIP; }
            set { psNvrIP = value; }
        }


        [Category("Functionality"),
        Description("Gets or sets the Camera Name")]
        public string CameraName
        {
            get { return psCameraName; }
            set { psCameraName = value; }
        }

        [Category("Functionality"),
        Description("Gets or sets the Camera Brand")]
        public string CameraBrand
        {
            get { return psCameraBrand; }
            set { psCameraBrand = value; }
        }

        [Category("Functionality"),
        Description("Gets or sets the Camera Index")]
        public int CamIndex
        {
            get { return piCamIndex; }
            set
            {
                piCamIndex = value;
            }

        }

        [Category("Functionality"),
        Description("Gets or sets the viewing frame rate")]
        public int ViewFR
        {
            get { return piViewFR; }
            set { piViewFR = value; }
        }

        /// <summary>
        /// Stores the type. Any type other than Digital hides the thumbnail panel. Digital leaves
        /// the panel's visibility as it was; it does not show the panel.
        /// </summary>
        [Category("Functionality"),
        Description("Gets or sets the PTZ type")]
        private PelneMex.CommonLib.EPtzType PTZType
        {
            get { return piPTZType; }
            set
            {
                piPTZType = value;
                
                // Hiding the thumbnail control when ptz type is not digital.
                if (PelneMex.CommonLib.EPtzType.Digital != piPTZType)
                {
                    mPicThumbNail.Visible = false;
                    return;
                }
            }
        }

        [Category("Functionality"),
        Description("Gets or sets the Click Enabled")]
        public bool ClickEnabled
        {
            get { return pbClickEnabled; }
            set { pbClickEnabled = value; }
        }

        [Category("Functionality"), 
        Description("Gets or sets type of communication")]
        public bool Encrypted
        {
            get { return pbEncrypted; }
            set {
                pbEncrypted = value;

                if (value.Equals(true))
                {
                    msProtocolPrefix = PelneMex.CommonLib.ProtocolPrefix;
                }
                else
                {
                    msProtocolPrefix = PelneMex.CommonLib.ProtocolPrefix;
                }
            }
        }

        [Category("Functionality"),
        Description("Gets or sets the UserName")]
        public string UserName
        {
            get { return psUserName; }
            set { psUserName = value; }
        }

        [Category("Functionality"),
        Description("Gets or sets the Password")]
        public string Password
        {
            get { return psPassword; }
            set { psPassword = value; }
        }

        public bool SyncPlayback
        {
            get { return bSyncPlayback; }
            set { bSyncPlayback = value; }
        }

        public System.Drawing.Color StatusLblBackColor
        {
            get { return mLblStatus.BackColor; }
            set { mLblStatus.BackColor = value; }
        }

        public System.Windows.Forms.BorderStyle StatusLblBorderStyle
        {
            get { return mLblStatus.BorderStyle; }
            set { mLblStatus.BorderStyle = value; }
        }
       
        /// <summary>
        /// STEELGRAY uses imgListColors image 0 and AQUABLUE uses image 1 for both panels. SELECTED
        /// later swaps the status bar image to 2 or 3. Setting THEME after SELECTED resets the
        /// status bar to its unselected image, so set SELECTED after THEME.
        /// </summary>
        public short THEME
        {
            get { return piTheme; }
            set
            {
                switch (value)
                {
                    case STEELGRAY:
                        this.BackColor = System.Drawing.Color.FromArgb(224, 224, 224);
                        panelStatusBar.BackColor = System.Drawing.Color.LightGray;
                        panelStatusBar.BackgroundImage = imgListColors.Images[0];

                        panelToolBar.BackColor = System.Drawing.Color.LightGray;
                        panelToolBar.BackgroundImage = imgListColors.Images[0];
                        break;
                    case AQUABLUE:
                        this.BackColor = System.Drawing.Color.FromArgb(224, 224, 224);
                        panelStatusBar.BackColor = System.Drawing.Color.Navy;
                        panelStatusBar.BackgroundImage = imgListColors.Images[1];
                        panelToolBar.BackColor = System.Drawing.Color.Navy;
                        panelToolBar.BackgroundImage = imgListColors.Images[1];
                        break;
                }
                // These steps run for every value, NONE included, so the thumbnail and status
                // label always follow the control's current BackColor.
                mPicThumbNail.BackColor = this.BackColor;  // Same back color to form
                StatusLblBackColor = this.BackColor; // Same back color to form
                piTheme = value;
            }
        }

        public DateTime CURR_DISP_TIME
        {
            get { return mdtCurrDispTime; }
            set { mdtCurrDispTime = value; }
        }

        /// <summary>
        /// With the STEELGRAY theme the status bar shows image 2 when selected and 0 when not.
        /// Every other theme, NONE included, shows images 3 and 1. imgListColors therefore needs at
        /// least four images, or the indexing throws.
        /// </summary>
        public bool SELECTED
        {
            get { return bSelected; }
            set
            {
                bSelected = value;
                if (bSelected.Equals(true))
                {
                    if (THEME.Equals(STEELGRAY))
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

        /// <summary>
        /// Shows or hides panelToolBar immediately, along with storing the flag.
        /// </summary>
        public bool SHOWPBCTRLS
        {
            get { return mbShowHoverToolbar; }
            set {
                mbShowHoverToolbar = value;
                panelToolBar.Visible = mbShowHoverToolbar;
            }
        }

        /// <summary>
        /// Reflects only the last PAUSE write: false after pausing and true after resuming. It is
        /// also false before PAUSE has ever been set.
        /// </summary>
        public bool PlayingVideo
        {
            get { return bPlayingVideo; }
        }

        /// <summary>
        /// The setter calls allocateMemoryForDecoding(true) on every assignment, even when the
        /// value does not change.
        /// </summary>
        private bool UseImgAccl
        {            
            get
            {
                return mbUseIntelLib;
            }
            set
            {
                mbUseIntelLib = value;
                allocateMemoryForDecoding(true);
            }
        }

        /// <summary>
        /// Fisheye modes turn off UseImgAccl, which also reallocates decoding memory. They then
        /// reset the native record, mark it as dome or horizontal, set the matching icon, hide the
        /// thumbnail and set mbFirstFishEyeCall. This runs again even when the same fisheye mode is
        /// assigned twice.
        /// </summary>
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
                    // miFishEyeCam is stored before any step that can throw. After a logged
                    // exception, the stored mode may not match the icon, the native record or the
                    // accelerator setting.
                    miFishEyeCam = value;
                    if (miFishEyeCam.Equals(HORIZ_FISHEYE) || miFishEyeCam.Equals(DOME_FISHEYE))
                    {
                        UseImgAccl = false;
                        LS_Reset(miUniqueIdForLS);
                        if (miFishEyeCam.Equals(HORIZ_FISHEYE))
                        {
                            this.btnFishEye.Image = imgListIcons.Images[ICON_HORIZ_FISHEYE];
                            LS_SetCameraIsDome(miUniqueIdForLS, false);
                        }
                        else
                        {
                            this.btnFishEye.Image = imgListIcons.Images[ICON_DOME_FISHEYE];
                            LS_SetCameraIsDome(miUniqueIdForLS, true);
                        }
                        showThumbnail(false);

                        mbFirstFishEyeCall = true;
                    }
                    else
                    {
                        // Leaving fisheye only swaps the icon. UseImgAccl, the native record and
                        // the thumbnail stay as they were.
                        this.btnFishEye.Image = imgListIcons.Images[ICON_NOFISHEYE];
                    }
                }
                catch (Exception ex)
                {
                    // Errors are logged under MODULE_NAME and swallowed, so the host never sees an
                    // exception from this setter.
                    PelneMex.CommonLib.logError(ADMpegVideo.MODULE_NAME, "FishEyeCam Property", ex);
                }
            }
        }
        
        /// <summary>
        /// The view mode, pan, tilt and zoom setters only store values; none of them calls
        /// LS_SetPTZ or any other native function itself.
        /// </summary>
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


        /// <summary>
        /// FPSLimit, IsDownsample and DownsampleWidth only store what the host gives them, with no
        /// range checks.
        /// </summary>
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

        /// <summary>
        /// Decides whether to abort Mpeg4 playback
        /// </summary>
        [Category("Functionality"),
        Description("Decides whether to abort Mpeg4 playback")]
        public bool AbortPlayback
        {
            get { return mAbortPlayback; }
            set { mAbortPlayback = value; }
        }
        #endregion

        #region Events
        /// <summary>
        /// Raised through OnFinDisplayingSec whenever FIN_DISP_SEC is set to true.
        /// </summary>
        [Category("Custom"),
        Description("Fires when the current sec has been displayed")]
        public event FinDispSecHandler FinDisplayingSec;

        /// <summary>
        /// Declared virtual so a derived control can intercept the event. An override must call the
        /// base method, or subscribers are not notified.
        /// </summary>
        protected virtual void OnFinDisplayingSec(object sender, DateTime DisplayedTime)
        {
            // Copying the delegate to a local first means that a subscriber removed on another
            // thread between the null check and the call cannot cause a NullReferenceException.
            FinDispSecHandler handler = FinDisplayingSec;
            if (handler != null)
            {
                handler(sender, DisplayedTime);
            }
        }
        #endregion
    }
}
