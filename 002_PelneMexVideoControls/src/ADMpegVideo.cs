/*
 * A Windows Forms control that shows decoded video, either as a live RTSP stream through a decoder
 * control or as playback of a recorded file through a container manager. playLiveVideo runs on the
 * UI thread and resets state and timers. It then starts a worker thread that probes the host with
 * a TCP connect, loads the stream, and reports through the private OnStreamLoaded and
 * OnStreamLoadFailed events. A display thread waits under mOLiveDisplaySync for decoded frames and
 * draws each one on the control's cached graphics, adding digital zoom cropping, a drag rectangle
 * and a thumbnail; that drawing state is guarded by lock(this). restartLiveVideo probes the
 * connection off the UI thread and posts the result to connectionCallback. connectionCallback asks
 * for repeated successful probes before it resumes, and it can swap in a fresh decoder while the
 * old one is stopped on its own thread.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Threading;
using System.Runtime.CompilerServices;
using System.IO;
using System.Diagnostics;

using JaldeVan;
using System.Net.Sockets;
using System.Timers;
using Mivibex.VxPlayListLib;
namespace PelneMex.VideoControls
{
    public partial class ADMpegVideo : UserControl
    {
        #region Delegates

        [Category("Custom")]
        [Description("Fires when a Button is pressed")]
        public event Button_MouseDownHandler Button_MouseDown;

        [Category("Custom")]
        [Description("Fires when the mouse is down in the MPEG Control")]
        public event EventHandler MPEGVideo_MouseDown;

        [Category("Custom")]
        [Description("Fires when the mouse enters  the MPEG Control")]
        public event EventHandler MPEGVideo_MouseEnter;

        [Category("Custom")]
        [Description("Fires when the mouse leaves MPEG Control")]
        public event EventHandler MPEGVideo_MouseLeave;

        [Category("Custom")]
        [Description("Fires when the Playback thread has reached the endtime")]
        public event PbThread_EndDownHandler PbThread_End;

        /// <summary>
        /// Raised directly on the loadRTSPStream worker thread after loadFile returns true, so
        /// handlers run off the UI thread.
        /// </summary>
        [Category("Custom")]
        [Description("Fires when the RTSP stream has been loaded successfully")]
        private event StreamHandler OnStreamLoaded;

        /// <summary>
        /// Raised on the loadRTSPStream worker thread when the TCP probe fails or loadFile returns
        /// false.
        /// </summary>
        [Category("Custom")]
        [Description("Fires when RTSP stream loading failed")]
        private event StreamHandler OnStreamLoadFailed;

        /// <summary>
        /// Raised by stopDecoder on its worker thread with the second element of its argument
        /// array, when that array has at least two elements and its restart flag is not set.
        /// </summary>
        [Category("Custom")]
        [Description("Fires when the decoder threads have stopped and been killed")]
        private event GenericCallback OnDecoderStopped;

        public event DigitalPTZChangedHandler DigitalPTZChanged;

        #endregion

        #region Destructor

        /// <summary>
        /// destructor
        /// </summary>
        ~ADMpegVideo()
        {
            // Runs on the finalizer thread when the control is collected, so stopVideo is then
            // called off the UI thread.
            stopVideo();
        }

        #endregion

        #region Private Member variables

        #region Constants

        private int SRCCOPY = 0x00CC0020;
        private string msProtocolPrefix = PelneMex.CommonLib.ProtocolPrefix;

        private bool bForward = true;
        private int miFpsLimit = 30;
        private ArrayList alFetchBuffer = new ArrayList();
        private ArrayList alDisplayBuffer = new ArrayList();
        private string mstrCurrSpeed = "Normal";
        private int SLEEP = 990;
        /// <summary>
        /// Length in seconds of a fetch group. playFile rounds the fetch second down to a multiple
        /// of it, so second 37 becomes 30.
        /// </summary>
        internal int BUFFERSIZE = 10;
        /// <summary>
        /// Stores BUFFERSIZE minus one as its own field, so it has to be changed together with
        /// BUFFERSIZE.
        /// </summary>
        private int BUFFER_MINUS1 = 9;
        private bool mbIsFirstFrametoDisp = true;

        #endregion

        /// <summary>
        /// Holds 14 entries. createIsoMinArray fills them in the constructor before the array is
        /// bound to cmMinIso, whose items show DisplayMem and return ValueMem.
        /// </summary>
        private IsoMin[] objIsoMin = new IsoMin[14];
        private long mBMPMemoryAllocSize = 1024 * 1024 * 5;
        private int mfFishEyeViewMode = 1;
        private float mfFishEyeZoom = 0.5F;
        private int miMaxSourceWidth = 2700;
        private int miMaxSourceHeight = 1600;
        private int miDestWidth = 600;
        private int miDestHeight = 400;
        private int miUniqueIdForLS = -1;
        private bool mbFirstFishEyeCall = true;
        private int miDownsampleWidth = 160;
        private CommonLib.EPtzType piPTZType = CommonLib.EPtzType.Digital;
        private short piTheme = 1;
        private string CurrFileName = "";
        /// <summary>
        /// Reused for every live frame by displayLiveCallbackFn. The source is in bitmap pixels and
        /// the destination, mDestRect, is in control pixels.
        /// </summary>
        private Rectangle mSrcRect = new Rectangle(0, 0, 0, 0);
        private Rectangle mDestRect = new Rectangle(0, 0, 0, 0);
        private string PreviousFileName = "";
        #endregion

        #region Constructor

        public ADMpegVideo()
        {
            // Must run first, because every later line touches designer-created controls.
            InitializeComponent();
            lblTime.Dock = DockStyle.Top;
            mPBConnectionProgress.SendToBack();
            // All lock objects are created here, before any method can start a thread that locks
            // on them.
            mOImageSync = new Object();
            mOImageSync1 = new Object();
            mOLiveImgSync = new Object();
            mOSecSync = new Object();
            mExportVideoSync = new Object();
            mIsDecoding = false;
            mIsDecoderStopped = false;
            mODecodeSync = new Object();
            mOLoadStream = new Object();
            mOLiveDisplaySync = new Object();
            // The control starts stopped, with the live gate open, so the first playLiveVideo call
            // passes the mAllowLiveStreaming check.
            mVideoStopped = true;
            mAllowLiveStreaming = true;
            mbWasPreviouslyStarted = false;
            mRRandom = new Random();
            resizeComponents();

            // The thumbnail shares the control's mouse up, down and move handlers, so a drag can
            // start on either surface.
            this.MouseEnter += handleMouseEnter;
            this.MouseWheel += handleWheelScrolled;
            this.MouseUp += handleMouseUp;
            this.MouseDown += handleMouseDown;
            this.MouseMove += handleMouseMove;

            mPicThumbNail.MouseUp += handleMouseUp;
            mPicThumbNail.MouseDown += handleMouseDown;
            mPicThumbNail.MouseMove += handleMouseMove;
            // Under Mono a hidden control's window keeps its old size until it is shown, so the graphics made at a
            // resize while hidden are made again when it is shown.
            this.VisibleChanged += (s, e) => mGVideoGraphics = this.CreateGraphics();

            // With these styles the control paints no background of its own, so the frames drawn
            // by the display thread are not erased. UpdateStyles applies the change.
            this.SetStyle(ControlStyles.UserPaint | ControlStyles.Opaque | ControlStyles.AllPaintingInWmPaint, true);

            this.UpdateStyles();
            Encrypted = false;
            mbMouseWasDragged = false;
            PTZType = CommonLib.EPtzType.Digital;
            if (CommonLib.EPtzType.Digital != PTZType)
            {
                showThumbnail(false);
            }

            // The control and thumbnail graphics are created once and reused by the display thread
            // for each frame. The thumbnail uses high-speed quality, since every frame is drawn to
            // it again at a small size.
            mGVideoGraphics = this.CreateGraphics();

            mGThumbnailGraphics = mPicThumbNail.CreateGraphics();
            mGThumbnailGraphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed;
            mGThumbnailGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;
            // The drag rectangle is a 2-pixel red and white hatched pen. The thumbnail mark is a
            // 1-pixel solid red pen.
            mPDragRectPen = new Pen(new System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.DottedDiamond, Color.Red, Color.White), 2);
            mPThumbnailMarkRectPen = new Pen(new SolidBrush(Color.Red), 1);
            // Created with a 500 ms interval but left disabled here.
            TimerPTZ = new System.Timers.Timer(500);

            iDrawAreaHeight = this.Height;
            // Selects the hour and minute indexes that equal the current clock values.
            cmbHour.SelectedIndex = System.DateTime.Now.Hour;
            cmbMin.SelectedIndex = System.DateTime.Now.Minute;
            lblStartAt.Text = "From: " + dtTimePickStartDate.Value.ToString();
            cmMinIso.SelectedIndex = 0;
            cmbSpeed.SelectedIndex = 1;
            panelToolBar.Height = panelTop.Height;

            // Must come before the data binding below, because the combo box reads objIsoMin at
            // assignment.
            createIsoMinArray();
            cmMinIso.DataSource = objIsoMin;
            cmMinIso.DisplayMember = "DisplayMem";
            cmMinIso.ValueMember = "ValueMem";

            VEMpeg4DecoderCtrl.setLogDebugInfo();
            mIsDisposing = false;
        }

        #region Live View

        /// <summary>
        /// mbEndTimeSet records that mdtEndTime now holds a value given by the caller rather than
        /// its default.
        /// </summary>
        public void setEndTime(DateTime pdtEndTime)
        {
            mdtEndTime = pdtEndTime;
            mbEndTimeSet = true;
        }

        /// <summary>
        /// plays live video
        /// </summary>
        public void playLiveVideo(object objRtspUrl)
        {
            // A call from another thread is re-run on the UI thread with the same argument. Invoke
            // blocks the caller until that call finishes.
            if (InvokeRequired.Equals(true))
            {
                GenericCallback d = new GenericCallback(playLiveVideo);
                this.Invoke(d, new Object[] { objRtspUrl });
                return;
            }

            string rtspUrl = (string)objRtspUrl;
            // While the gate is closed, the request only records the URL. During a reconnection it
            // also marks the URL to be played, and connectionCallback later passes it back here.
            if (!mAllowLiveStreaming)
            {
                mCurrRTSPUrl = rtspUrl;
                if (mReconnectionInProgress)
                {
                    mPlayVideoDuringNVRReconnection = true;
                    showStatus("Opening...", true);
                }
                return;
            }

            // Closes the gate before loading. In this code it reopens through
            // switchToBackupDecoder, or through stopDecoder when its restart flag is set.
            mAllowLiveStreaming = false;
            mCurrRTSPUrl = "";

            // The decoder is initialized on first use. If it is still not initialized, or the URL
            // is null or empty, the method returns without loading.
            if (!veMpeg4DecoderCtrl1.Initialized)
            {
                veMpeg4DecoderCtrl1.init(false, AppRegPath);
            }

            if (veMpeg4DecoderCtrl1.Initialized)
            {
                if (string.IsNullOrEmpty(rtspUrl).Equals(false))
                {
                    showStatus("Opening...", true);
                    // Clearing the handlers before subscribing keeps repeated playLiveVideo calls
                    // from stacking duplicate OnFileParsed handlers.
                    veMpeg4DecoderCtrl1.clearFileParsedEventHandlers();
                    veMpeg4DecoderCtrl1.OnFileParsed += decoderFileParsedEventHandler;

                    // Must run before the thread starts. It sets mRTSPUrl, clears
                    // mAbortLiveStreamLoadThread and registers the stream events that
                    // loadRTSPStream raises.
                    resetLiveVideoData(rtspUrl);

                    // A plain TCP probe is made first, and the stream is then loaded, both on
                    // their own thread, so neither the probe nor loadFile holds the UI thread.
                    Thread loadRTSPUrlThread = new Thread(new ParameterizedThreadStart(loadRTSPStream));
                    loadRTSPUrlThread.Name = "loadRTSPUrl";
                    loadRTSPUrlThread.Start(rtspUrl);
                }
            }
        }

        /// <summary>
        /// Play from file
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="PlayForward"></param>
        private void playFromFile(string fileName, bool PlayForward)
        {
            // The display thread starts before any file or track fetch begins, so it is already
            // running when frames arrive.
            FORWARD = PlayForward;
            mTDisplayThread = new Thread(dispVideoMultiBuffThread);
            mTDisplayThread.Name = THREAD_NAME_FOR_PLAYBACK_DISPLAY;
            mTDisplayThread.Start();
            bPlayingVideo = true;
            // A null name also takes this branch, and playFile then does nothing. Only the empty
            // string falls through to the playlist.
            if (fileName != "")
            {
                playFile(fileName);
                return;
            }
            // The playlist advances only when no track is current (position -1). The fetch and
            // file times are set to the next track's start time before it plays.
            if (mPlayList != null)
            {
                if (mPlayList.GetCurrentTrackPos() == -1)
                {
                    VxPlayListItem li = (VxPlayListItem)mPlayList.GetNextTrack();
                    if (li != null)
                    {
                        mdtCurrFetchTime = li.TrackStartTime;
                        mdtFileTime = mdtCurrFetchTime;
                        mPlayList.PlayNextTrack();
                    }
                }
            }
        }

        private void playFile(string fileName)
        {
            ePLAYBACK_ABORT eAbortCause;
            if (!veMpeg4DecoderCtrl1.Initialized)
            {
                veMpeg4DecoderCtrl1.init(false, AppRegPath);
            }

            if (fileName != null && fileName != "")
            {
                FileInfo fInfo = new FileInfo(fileName);
                CurrFileName = fInfo.Name;

                mStartSec = 0;
                int beginningFileToFetchIndexMod = 0;
                int beginningIndex = -1;

                // Math.DivRem returns the quotient of second by BUFFERSIZE, and multiplying it
                // back rounds down to the group start. For a fetch at hh:mm:37 this gives 30.
                int beginningCombinedIndexMod = ((int)Math.DivRem(mdtCurrFetchTime.Second, BUFFERSIZE, out beginningFileToFetchIndexMod)) * BUFFERSIZE;

                CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME,
                    "playFile", "PlayFile for Cam " + CamIndex + " File time: " + mdtFileTime.ToString() + " Fetch time: " + mdtCurrFetchTime.ToString());

                // A year after 1900 excludes a default DateTime. Only the seconds fields are
                // compared. For file second 12 and fetch second 37, the result is 30 - 10 = 20. If
                // the file's group is later, for example file second 45 and fetch second 25, the
                // difference is 20 - 40 < 0 and 20 is kept.
                if (mdtFileTime.Year > 1900 && mdtFileTime.CompareTo(mdtCurrFetchTime) < 0)
                {
                    beginningIndex = ((int)Math.DivRem(mdtFileTime.Second, BUFFERSIZE, out beginningFileToFetchIndexMod)) * BUFFERSIZE;
                    int timeDifferenceInSec = beginningCombinedIndexMod - beginningIndex;

                    if (timeDifferenceInSec >= 0)
                    {
                        beginningCombinedIndexMod -= beginningIndex;
                    }
                }
                else
                {
                    // With no valid file time, or a file time not earlier than the fetch time,
                    // playback starts at offset 0.
                    beginningCombinedIndexMod = 0;
                }
                // AbortPlayback and eAbortCause are read right after this constructor returns, so
                // they reflect anything set while containerMgr was being built.
                mobjContainerMgr = new containerMgr(this, mdtFileTime, beginningCombinedIndexMod, fileName, FORWARD);
                if (AbortPlayback)
                {
                    // The cause is copied to a local, and both fields are cleared before acting,
                    // so a new playback started from these branches sees no stale abort. Any other
                    // cause does nothing.
                    AbortPlayback = false;
                    eAbortCause = this.eAbortCause;
                    this.eAbortCause = ePLAYBACK_ABORT.NONE;
                    switch (eAbortCause)
                    {
                        case ePLAYBACK_ABORT.BAD_MP4_FILE:
                            stopPlayback();
                            Thread.Sleep(100);
                            showStatus("Error occurred in playing back video. Please try again later.");
                            CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "playFile", "showStatus - Error occurred in playing back");
                            break;
                        case ePLAYBACK_ABORT.OFFSET_OUT_OF_RANGE:
                            // An offset past the file's range is handled as reaching the end of
                            // the file.
                            processEndOfFile(false);
                            break;
                    }
                    this.eAbortCause = ePLAYBACK_ABORT.NONE;
                }
            }
        }

        public void restartLiveVideo()
        {
            CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "restartLiveVideo", "Restarting live video");
            // The health timer is disabled so it cannot fire again while this probe runs. The
            // probe runs on its own thread because TcpClient.Connect blocks.
            mLiveViewHealthTimer.Enabled = false;
            Thread connectionCheckThread = new Thread(new ParameterizedThreadStart(checkNVRConnection));
            connectionCheckThread.Start(mRTSPUrl);
        }

        private void checkNVRConnection(object rtspUrl)
        {
            bool connStatus = checkRTSPConnection((string)rtspUrl);
            GenericCallback d = new GenericCallback(connectionCallback);
            // BeginInvoke posts the result to the UI thread without waiting, so connectionCallback
            // always runs there.
            BeginInvoke(d, new object[] { connStatus });
        }

        private void connectionCallback(object objConnStatus)
        {
            bool connectionStatus = (bool)objConnStatus;
            bool delayedConnectionResumption = false;
            // This snapshot is taken before the accepted branch clears mReconnectionInProgress, so
            // the block at the end still knows a reconnection was running.
            bool reconnectionInProgress = mReconnectionInProgress;
            try
            {
                // A successful probe is accepted only after earlier successes. Below 10 attempts,
                // and from 11 to 19, two earlier successes are needed. At exactly 10 or at 20 and
                // above, three are needed. For example, with 3 attempts the first success (count
                // 0) and the second (count 1) are turned into delayed failures, and the third
                // (count 2) is accepted.
                if (connectionStatus.Equals(true))
                {
                    if (mNumRTSPReconnectionAttempts < 10)
                    {
                        if (mNumSuccessfulRTSPConnectionAttempts < 2)
                        {
                            connectionStatus = false;
                            delayedConnectionResumption = true; ;
                        }
                    }
                    else if (mNumRTSPReconnectionAttempts > 10 && mNumRTSPReconnectionAttempts < 20)
                    {
                        if (mNumSuccessfulRTSPConnectionAttempts < 2)
                        {
                            connectionStatus = false;
                            delayedConnectionResumption = true;
                        }
                    }
                    else
                    {
                        if (mNumSuccessfulRTSPConnectionAttempts < 3)
                        {
                            connectionStatus = false;
                            delayedConnectionResumption = true; ;
                        }
                    }
                    mNumSuccessfulRTSPConnectionAttempts++;
                    CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "connectionCallback",
                        "Delaying conn resumption, Total: " + mNumRTSPReconnectionAttempts + " Succ: " + mNumSuccessfulRTSPConnectionAttempts);
                }
                // A failed or delayed probe counts as one attempt and enables the health timer
                // again, until MAX_RECONNECTION_ATTEMPTS is reached. The timer then stays off and
                // a final message is shown. No status is shown while a play request is pending, so
                // the "Opening..." text remains.
                if (connectionStatus.Equals(false))
                {
                    string str = "";
                    if (mNumRTSPReconnectionAttempts < MAX_RECONNECTION_ATTEMPTS)
                    {
                        mNumRTSPReconnectionAttempts++;
                        if (delayedConnectionResumption.Equals(false))
                        {
                            str = "Fetch request failed. Reconnecting...(" + mNumRTSPReconnectionAttempts + ")";
                        }
                        else
                        {
                            str = CONNECTION_DELAY_TEXT;
                        }
                        mLiveViewHealthTimer.Enabled = true;
                    }
                    else
                    {
                        str = "Cannot connect to NVR";
                    }
                    if (!mPlayVideoDuringNVRReconnection)
                    {
                        showStatus(str, true);
                    }
                }
                else
                {
                    // On an accepted connection, the current stream is stopped and both counters
                    // are reset for the next outage. A stream stopped during the reconnection is
                    // not restarted: the block below swaps its decoder.
                    mLiveViewHealthTimer.Enabled = false;
                    mReconnectionInProgress = false;
                    if (!mVideoStoppedDuringNVRReconnection)
                    {
                        mCurrRTSPUrl = mRTSPUrl;
                        stopLiveVideo(false, false);
                    }
                    mNumRTSPReconnectionAttempts = 0;
                    mNumSuccessfulRTSPConnectionAttempts = 0;
                }
                // This block runs whether or not this probe was accepted, and only when the video
                // was stopped during a reconnection that was running when this callback began.
                if (mVideoStoppedDuringNVRReconnection && reconnectionInProgress)
                {
                    switchToBackupDecoder();
                    mVideoStoppedDuringNVRReconnection = false;
                    if (OnStopVideoDuringReconnect != null)
                        OnStopVideoDuringReconnect(this, new EventArgsNVRReconnect(false));
                    if (mPlayVideoDuringNVRReconnection)
                    {
                        mPlayVideoDuringNVRReconnection = false;
                        mReconnectionInProgress = false;
                        if (OnSetStatusMsg != null)
                            OnSetStatusMsg(this, new EventArgsNVRReconnect(""));
                        // playLiveVideo now passes its gate because switchToBackupDecoder reopened
                        // mAllowLiveStreaming. It initializes the new decoder lazily.
                        authenticateRTSP(mCurrRTSPUrl);
                        CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME,
                            "stopLiveVideo", "Calling playLiveVideo from connectionCallback");
                        playLiveVideo(mCurrRTSPUrl);
                    }
                    else
                    {
                        CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "connectionCallback", "Setting status Ready");
                        showStatus("Ready", true);
                    }
                }
            }
            catch (Exception ex)
            {
                // This runs as a posted UI callback, so exceptions are logged here and do not
                // reach the message loop.
                CommonLib.logError(MODULE_NAME, "connectionCallback", ex);
            }
        }

        private void switchToBackupDecoder()
        {
            // The new decoder is assigned before the old one is stopped, so later calls use it at
            // once. The old one is stopped on its own thread so the UI thread does not wait for
            // stopDecoding. The one-element array means no OnDecoderStopped is raised.
            VEMpeg4DecoderCtrl ctrlOldDecoder = veMpeg4DecoderCtrl1;
            veMpeg4DecoderCtrl1 = new VEMpeg4DecoderCtrl();
            mLiveViewHealthTimer.Enabled = false;
            mAllowLiveStreaming = true;
            Thread stopDecoderThread = new Thread(stopDecoder);
            stopDecoderThread.Start(new Object[] { ctrlOldDecoder });
        }

        private void stopDecoder(object objArr)
        {
            // Array layout: [0] is the decoder to stop, [1] is the value passed to
            // OnDecoderStopped, and [2] is an optional bool restart flag. A restart flag of true
            // reopens the live gate and ends the thread instead of raising the event.
            Object[] arrObjects = (Object[])objArr;

            if (arrObjects.Length > 0)
            {
                VEMpeg4DecoderCtrl ctrlDecoder = arrObjects[0] as VEMpeg4DecoderCtrl;
                if (ctrlDecoder != null)
                {
                    try
                    {
                        // Errors from stopDecoding are logged so the dispose and callback steps
                        // below still run.
                        ctrlDecoder.stopDecoding();
                    }
                    catch (Exception ex)
                    {
                        CommonLib.logError(MODULE_NAME, "stopDecoder", ex);
                    }
                }
                // While the control is disposing, the thread ends itself right after stopping the
                // decoder and skips every callback.
                if (mIsDisposing)
                {
                    Thread.CurrentThread.Abort();
                }
                if (arrObjects.Length > 2)
                {
                    bool restartThread = (bool)arrObjects[2];
                    if (restartThread)
                    {
                        mAllowLiveStreaming = true;
                        Thread.CurrentThread.Abort();
                    }
                    else
                    {
                        OnDecoderStopped(arrObjects[1]);
                    }
                }
                else if (arrObjects.Length > 1)
                {
                    OnDecoderStopped(arrObjects[1]);
                }
            }
        }

        private void resetLiveVideoData(string url)
        {
            // Puts all per-stream flags and counters into their start state for a new URL.
            // mDecoderFileParsed is written under mOLiveDisplaySync, the same lock
            // decoderFileParsedEventHandler and _display use.
            mIsLiveStreamLoaded = eSTREAM_LOAD_STATUS.STREAM_NOT_LOADED;
            mVideoStopped = false;
            mAbortLiveStreamLoadThread = false;
            mStopDecoderThreadEnabled = false;
            mRTSPUrl = url;
            registerLiveStreamEventHandlers();
            veMpeg4DecoderCtrl1.setUDPInterruptState(0);
            mUDPInterruptCBSet = false;
            lock (mOLiveDisplaySync)
            {
                mDecoderFileParsed = false;
            }
            mNumStreamLoadChecks = 0;
            // New timers are made for each stream. SynchronizingObject makes Elapsed run on the UI
            // thread. The 3 s load timer starts now, while the 5 s health timer stays disabled
            // until connectionCallback or other code enables it.
            mRTSPStreamLoadTimer = new System.Timers.Timer(3000);
            mRTSPStreamLoadTimer.Elapsed += new ElapsedEventHandler(mRTSPStreamLoadTimer_Elapsed);
            mRTSPStreamLoadTimer.SynchronizingObject = this; ;
            mRTSPStreamLoadTimer.Enabled = true;
            mLiveViewHealthTimer = new System.Timers.Timer(5000);
            mLiveViewHealthTimer.Elapsed += new ElapsedEventHandler(mLiveViewHealthTimer_Elapsed);
            mLiveViewHealthTimer.SynchronizingObject = this; ;
            mDecodedFrameTempCtr = 0;
            mNumRTSPReconnectionAttempts = 0;
            mNumSuccessfulRTSPConnectionAttempts = 0;
            mReconnectionInProgress = false;
            mNumChecksStreamLoadLock = 0;
        }

        private bool checkRTSPConnection(string rtspUrl)
        {
            bool bConnResult = false;
            Uri uri = new Uri(rtspUrl);
            string rtspIP = uri.Host;
            int port = uri.Port;
            // No port known for the URL: assume the connection is available
            if (port == -1)
            {
                return true;
            }
            // Connect blocks until the TCP handshake succeeds or fails. Success proves only that
            // the port accepted a connection, not that RTSP answered. The client is closed on both
            // paths because Close follows the catch blocks.
            TcpClient tcpClient = new TcpClient();
            try
            {
                tcpClient.Connect(rtspIP, port);
                bConnResult = true;
            }
            catch (SocketException socketException)
            {
                CommonLib.logError(MODULE_NAME, "checkRTSPConnection", socketException.Message);
            }
            catch (Exception ex)
            {
                CommonLib.logError(MODULE_NAME, "checkRTSPConnection", ex.Message);
            }
            if (tcpClient != null)
            {
                tcpClient.Close();
            }
            return bConnResult;
        }

        private void loadRTSPStream(object rtspUrl)
        {
            string realRtspUrl = (string)rtspUrl;
            // Lets a pending load thread end at once if an abort was requested before it started.
            if (mAbortLiveStreamLoadThread)
            {
                Thread.CurrentThread.Abort();
            }
            // A refused TCP connection reports failure without calling loadFile.
            if (!checkRTSPConnection(realRtspUrl))
            {
                if (OnStreamLoadFailed != null)
                {
                    OnStreamLoadFailed();
                }
                return;
            }
            // The control's size is read on this worker thread at call time and handed to the
            // decoder.
            bool isLoaded = veMpeg4DecoderCtrl1.loadFile(realRtspUrl, this.Width, this.Height);
            if (isLoaded)
            {
                if (OnStreamLoaded != null)
                {
                    OnStreamLoaded();
                }
            }
            else
            {
                if (OnStreamLoadFailed != null)
                {
                    OnStreamLoadFailed();
                }
            }
        }

        private void decoderFileParsedEventHandler(object sender, EventArgs e)
        {
            // Uses the same lock as _display and resetLiveVideoData, so the flag is never read
            // while it is being changed.
            lock (mOLiveDisplaySync)
            {
                mDecoderFileParsed = true;
            }
        }

        private void displayLiveVideoThread()
        {
            try
            {
                while (true)
                {
                    // mVideoStopped is checked once per loop, so setting it ends the thread after
                    // the current frame.
                    if (mVideoStopped)
                    {
                        CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "display",
                    "Exiting from Display thread id - " + mTDisplayThread.ManagedThreadId.ToString());
                        break;
                    }

                    // Pause protocol: when PAUSE is seen at the end of an iteration, the sleeping
                    // flag is set. The next iteration pulses any thread waiting on this, then
                    // sleeps until Thread.Interrupt, which clears the flag.
                    if (mIsDisplayThreadSleeping.Equals(false))
                    {
                        _display();
                    }
                    else
                    {
                        lock (this)
                        {
                            Monitor.Pulse(this);
                        }
                        try
                        {
                            Thread.Sleep(Timeout.Infinite);
                        }
                        catch (ThreadInterruptedException)
                        {
                            Debug.WriteLine("Resuming play");
                            mIsDisplayThreadSleeping = false;
                        }
                    }

                    lock (this)
                    {
                        if (PAUSE)
                        {
                            mIsDisplayThreadSleeping = true;
                        }
                    }
                }
            }
            catch (ThreadAbortException ex)
            {
                CommonLib.logError(MODULE_NAME, "display(): Thread id-" + mTDisplayThread.ManagedThreadId.ToString() + " aborted", ex);
            }
            catch (ArgumentOutOfRangeException ex)
            {
                CommonLib.logError(MODULE_NAME, "display", ex);
            }
            catch (NullReferenceException ex)
            {
                CommonLib.logError(MODULE_NAME, "display", ex);
            }
        }

        private void _display()
        {
            // In order to handle delay in establishing new RTSP connections
            lock (mOLiveDisplaySync)
            {
                // Waits in 10 ms slices while an initialized decoder has an empty queue. The wait
                // stops when mStopLiveDisplay is set or the decoder is null or uninitialized.
                // Monitor.Wait releases the lock, so other holders of mOLiveDisplaySync can run
                // meanwhile.
                while (veMpeg4DecoderCtrl1 != null && veMpeg4DecoderCtrl1.Initialized && veMpeg4DecoderCtrl1.QueueSize == 0)
                {
                    if (mStopLiveDisplay)
                    {
                        break;
                    }
                    Monitor.Wait(mOLiveDisplaySync, 10);
                }
            }

            // The queue is checked again because the wait can end with no frame ready.
            if (!mVideoStopped && veMpeg4DecoderCtrl1.QueueSize > 0)
            {
                displayLiveCallbackFn();
            }
        }

        private void displayLiveCallbackFn()
        {
            try
            {
                VideoFrame frame = veMpeg4DecoderCtrl1.getCurrentDecodedImg();
                if (frame != null)
                {
                    Bitmap displayBM = (Bitmap)frame.FrameBmp;
                    #region New Code

                    if (displayBM != null)
                    {
                        // A copy is kept in the image buffer because displayBM is disposed at the
                        // end of this method. It is swapped under lock(this), under which
                        // getCurrentDispFrame draws on it from the UI thread.
                        lock (this)
                        {
                            if (mBMImageBuffer != null)
                            {
                                mBMImageBuffer.Dispose();
                            }
                            mBMImageBuffer = displayBM.Clone() as Bitmap;
                        }

                        // A digital zoom is active only for the Digital PTZ type with a positive
                        // zoom value. The zoom rectangle is kept in control coordinates and scaled
                        // to bitmap pixels. The float is cast to int before the multiplication:
                        // for a 640-wide control and a 1280-wide bitmap, TLX 100.7 becomes 100 *
                        // 1280 / 640 = 200.
                        if (PTZType == CommonLib.EPtzType.Digital && mfDZoomValue > 0)
                        {
                            mSrcRect.X = ((int)mfDZoomRectTLX * displayBM.Width / Width);
                            mSrcRect.Y = ((int)mfDZoomRectTLY * displayBM.Height / Height);
                            mSrcRect.Width = ((int)mfDZoomRectWidth * displayBM.Width / Width);
                            mSrcRect.Height = ((int)mfDZoomRectHeight * displayBM.Height / Height);

                            mDestRect.X = 0;
                            mDestRect.Y = 0;
                            mDestRect.Width = Width;
                            mDestRect.Height = Height;

                            lock (veMpeg4DecoderCtrl1.mLocker)
                            {
                                veMpeg4DecoderCtrl1.ResizeImage = false;
                            }
                        }
                        else
                        {
                            mSrcRect.X = 0;
                            mSrcRect.Y = 0;
                            mSrcRect.Width = displayBM.Width;
                            mSrcRect.Height = displayBM.Height;
                            mDestRect.X = 0;
                            mDestRect.Y = 0;
                            mDestRect.Width = Width;
                            mDestRect.Height = Height;

                            lock (veMpeg4DecoderCtrl1.mLocker)
                            {
                                veMpeg4DecoderCtrl1.ResizeImage = true;
                            }
                        }

                        lock (this)
                        {
                            // The rectangles are equal only when the bitmap is exactly
                            // control-sized with no crop, for example 600x400 on 600x400. In that
                            // case the simpler DrawImage overload is used.
                            if (mSrcRect == mDestRect)
                            {
                                mGVideoGraphics.DrawImage(displayBM,
                                    0, 0, Width, Height);
                            }
                            else
                            {
                                mGVideoGraphics.DrawImage(displayBM,
                                    mDestRect, mSrcRect, GraphicsUnit.Pixel);
                            }
                        }

                        if (mbMouseWasDragged)
                        {

                            int iDragRectStartX = 0, iDragRectStartY = 0,
                                iDragRectEndX = 0, iDragRectEndY = 0;

                            // Sorting the drag corners gives positive sizes for a drag in any
                            // direction. A drag from (300,200) to (100,50) draws at (100,50) with
                            // size 200x150.
                            iDragRectStartX = miDragStartX < miDragEndX ? miDragStartX : miDragEndX;
                            iDragRectStartY = miDragStartY < miDragEndY ? miDragStartY : miDragEndY;
                            iDragRectEndX = miDragStartX > miDragEndX ? miDragStartX : miDragEndX;
                            iDragRectEndY = miDragStartY > miDragEndY ? miDragStartY : miDragEndY;

                            lock (this)
                            {
                                mGVideoGraphics.DrawRectangle(mPDragRectPen,
                                                iDragRectStartX, iDragRectStartY,
                                                iDragRectEndX - iDragRectStartX, iDragRectEndY - iDragRectStartY);
                            }
                        }
                        //Thumbnail
                        lock (this)
                        {
                            // The whole frame is scaled into the thumbnail and overlaid with the
                            // rectangle held in the mfThumbnailMark fields, but only while the
                            // thumbnail is visible in Digital mode.
                            if ((mPicThumbNail != null) && (mPicThumbNail.Visible) &&
                                (mGThumbnailGraphics != null) && CommonLib.EPtzType.Digital == PTZType)
                            {
                                try
                                {
                                    mGThumbnailGraphics.DrawImage(displayBM,
                                            0, 0, mPicThumbNail.Width, mPicThumbNail.Height);
                                    mGThumbnailGraphics.DrawRectangle(mPThumbnailMarkRectPen,
                                                mfThumbnailMarkTLX, mfThumbnailMarkTLY,
                                                mfThumbnailMarkBRX - mfThumbnailMarkTLX, mfThumbnailMarkBRY - mfThumbnailMarkTLY);
                                }
                                catch (Exception ex)
                                {
                                    CommonLib.logError(MODULE_NAME, "doDispVideo Point 3: ; zerver ip:"
                                        + NvrIP + " ;camIndex: " + CamIndex + ";cameraName: " + CameraName + ";camera brand = " + CameraBrand, ex);
                                }
                            }
                            else
                            {
                                if (mPicThumbNail == null || mGThumbnailGraphics == null)
                                {
                                    if (CommonLib.EPtzType.Digital == PTZType)
                                    {
                                        showStatus(mKInvalidThmbNailFrameStr);
                                    }
                                }
                            }
                            // This thread draws outside any paint, so the frame is sent on to the window here.
                            mGVideoGraphics.Flush();
                        }
                        // The frame bitmap is disposed after all drawing is done. The clone in
                        // mBMImageBuffer stays valid.
                        displayBM.Dispose();
                    }

                    #endregion New Code
                }
            }
            catch (ArgumentException ae)
            {
                CommonLib.logError(MODULE_NAME, "displayCallbackFn", ae);
            }
            catch (Exception ex)
            {
                CommonLib.logError(MODULE_NAME, "displayCallbackFn", ex);
            }
        }

        #endregion Live View

        #endregion
    }
}
