/*
 * Decodes an MPEG-4 file or an RTSP stream through the AvDn wrapper on a background thread, and
 * paints the frames onto this control from a second thread. loadFile opens the input, picks the
 * first video stream, opens its decoder and allocates the packet, frames and bitmaps.
 * startDecoding seeks (files) or just launches doPacketDecode, which reads packets; decode turns
 * finished pictures into bitmaps and addBitmapToQueue stores clones. File frames reach the display
 * through mVideoFrameQueue, live frames through one slot guarded by mLocker. Pause works by flags
 * plus Thread.Interrupt, and init must run before loadFile.
 */
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Configuration;
using System.Drawing;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Drawing.Imaging;
using System.Media;
using System.Timers;

using AvDn;

namespace PelneMex.VideoControls
{
    /// <summary>
    /// Holds one input at a time; its decoder state lives in instance fields shared by the UI,
    /// decode and display threads, while the decoder lock and usage counter are static and shared
    /// by every instance.
    /// </summary>
    public class VEMpeg4DecoderCtrl : UserControl
    {
        private static int mFrameCtr = 0;
        /// <summary>
        /// Milliseconds the display thread sleeps between file frames at 1X;
        /// cmbPlaySpeed_SelectedIndexChanged scales it, e.g. 1/2X gives 66 ms.
        /// </summary>
        private const int DEFAULT_PLAYBACK_SPEED = 33;
        /// <summary>
        /// Milliseconds the decode thread sleeps after each file packet while video is displayed;
        /// headless decoding sleeps 1 ms and live packets are not throttled.
        /// </summary>
        private const int DEFAULT_DECODE_SPEED = 20;
        /// <summary>
        /// Initial capacity only: file frames are enqueued without a bound, live frames up to
        /// VIDEO_FRAME_QUEUE_MAX_FRAMES.
        /// </summary>
        private const int VIDEO_FRAME_QUEUE_CAPACITY = 250;
        /// <summary>
        /// Live cap: once two frames are waiting, addBitmapToQueue disposes the new clone instead
        /// of queuing it.
        /// </summary>
        private const int VIDEO_FRAME_QUEUE_MAX_FRAMES = 2;
        /// <summary>
        /// Monitor.Wait timeout in ms for the start-up polls; with 20 polls a caller waits about 10
        /// s at most.
        /// </summary>
        private const int DECODE_THREAD_START_WAIT_TIMEOUT = 500;
        /// <summary>
        /// hasThreadStarted needs the new thread running within 19 waits; startDecoding gives an
        /// old thread up to 21 waits to finish.
        /// </summary>
        private const int DECODE_THREAD_START_POLLING_CTR = 20;
        private const int DECODE_THREAD_STOP_POLLING_CTR = 20;
        /// <summary>
        /// stopDecoding waits this many ms for the decode thread to exit before dropping its
        /// reference anyway.
        /// </summary>
        private const int DECODER_THREAD_JOIN_TIMEOUT = 5000;

        /// <summary>
        /// Module tag passed to every CommonLib log call in this class.
        /// </summary>
        private static string MODULE_NAME = "ADMpegVideo";
        private static string TEST_FILE_NAME = "TestFile";

        /// <summary>
        /// Set once by setLogDebugInfo so the config file is read only on the first call in the
        /// process.
        /// </summary>
        private static bool isLogInfoSet = false;
        /// <summary>
        /// Switch passed to every CommonLib.logDebugInfo call here; setLogDebugInfo can turn it on
        /// from the logDebugInfo app setting.
        /// </summary>
        public static bool LOG_DEBUG_INFO = false;

        /// <summary>
        /// Static lock shared by all instances: stream probing, decoder open and decoder close run
        /// under it one at a time across controls.
        /// </summary>
        private static Object sDecoderGlobalMutex = new Object();
        /// <summary>
        /// Decoders opened minus decoders closed across all instances, changed only under
        /// sDecoderGlobalMutex and written to the debug log.
        /// </summary>
        private static int sCodecCtxUsageCtr = 0;

        public delegate void DisplayCallBack();
        public delegate void SeekFrameDelegate(Object[] param);
        /// <summary>
        /// Reported through DecoderErrFlag; COLOR_CONVERSION_FAILED is set by decode just before it
        /// asks the decode thread to abort.
        /// </summary>
        public enum eDECODER_ERROR_FLAGS
        {
            NO_ERROR = 0,
            COLOR_CONVERSION_FAILED
        }

        /// <summary>
        /// Seek request handed to seekToFrame: seek_pos is the start second computed by
        /// startDecoding, and the bool becomes seek_flag 0 for true or -1 for false before
        /// SeekFrame receives it.
        /// </summary>
        private class SeekInfo
        {
            public int seek_pos;
            public int seek_flag;

            public SeekInfo(int pos, bool flag)
            {
                seek_pos = pos;
                seek_flag = flag ? 0 : -1;
            }
        }


        //Fields
        AvDnFormatContext mFormatCtx;
        /// <summary>
        /// Codec context of the chosen video stream; null until loadFile finds it and again after
        /// resetBuffers closes it.
        /// </summary>
        AvDnCodecContext mCodecCtx;
        /// <summary>
        /// Stream whose TimeBase converts packet pts values to seconds in ignoreFrame and
        /// isEndTimeReached.
        /// </summary>
        AvDnStream mVideoStream;
        /// <summary>
        /// Target of DecodeVideo; its PictType drives key-frame and GOP tracking.
        /// </summary>
        AvDnFrame mFrame;
        AvDnFrame mFrameDownsample;
        /// <summary>
        /// Frame whose picture planes point into mVideoFrameBuffer; it receives the BGR24
        /// conversion on the resizing path.
        /// </summary>
        AvDnFrame mFrameRGB;
        /// <summary>
        /// One packet reused for every ReadFrame; the decode loop frees it after each pass.
        /// </summary>
        AvDnPacket mPacket;

        /// <summary>
        /// Both threads park in Sleep(Timeout.Infinite) while paused and are woken by Interrupt;
        /// mDecodeThread runs doPacketDecode, mDisplayThread runs display.
        /// </summary>
        Thread mDisplayThread;
        Thread mDecodeThread;

        /// <summary>
        /// Decoded frames waiting for the display or for getCurrentDecodedImg; producers and
        /// consumers lock on the queue object itself.
        /// </summary>
        Queue<VideoFrame> mVideoFrameQueue;
        /// <summary>
        /// Native BGR24 buffer of mNumBytes, allocated in setFrameInfo and freed by resetBuffers,
        /// which sets it back to zero.
        /// </summary>
        IntPtr mVideoFrameBuffer;

        /// <summary>
        /// Display sleep in ms, written under lock(this) by the speed combo box.
        /// </summary>
        int mPlaybackSpeed;
        int mDecodeSpeed;

        /// <summary>
        /// Frames counted by the decode thread with Interlocked; it is also the live frame stamp,
        /// the on-screen frame number and the FPS numerator.
        /// </summary>
        int mDecodedFrameCtr;
        /// <summary>
        /// GOP size reported by the codec; getStartSecond falls back to it while no GOP size has
        /// been measured.
        /// </summary>
        int mCodecCtxGOPSize;
        
        /// <summary>
        /// Seek window in seconds set by startDecoding: frames before mStartTimestamp are dropped
        /// and decoding stops at the first video packet after mEndTimestamp.
        /// </summary>
        double mStartTimestamp;
        double mEndTimestamp;
        /// <summary>
        /// Seconds of the last video packet checked by ignoreFrame, stored on each queued file
        /// frame.
        /// </summary>
        double mCurrentTimestamp = 0;

        /// <summary>
        /// Graphics for this control, created once in initDisplayElements and used from the display
        /// thread for every draw.
        /// </summary>
        Graphics mGPlaybackGraphics;
        Brush mOverlayBrush;
        Brush mOverlayBrushBlack;
        Brush mOverlayBrushRed;
        Font mOverlayFont;
        Point mOverlayPoint;
        Point mOverlayPoint1;
        Point mOverlayPointFPS;
        
        Point mImageCoord;
        /// <summary>
        /// White box filled in place of video while display is turned off.
        /// </summary>
        RectangleF mDrawRect;

        Pen mRectPen;
        /// <summary>
        /// Pool of reusable bitmaps consulted by getVideoFrameBitmap for live streams.
        /// </summary>
        List<Bitmap> mVideoFrameBitmapArr;
        /// <summary>
        /// Whichever of the two reusable bitmaps decode filled last; it is cloned before anything
        /// is queued.
        /// </summary>
        Bitmap mDecodedFrameBitmap;
        /// <summary>
        /// Bitmap at the decoded frame size, filled when resizing is off.
        /// </summary>
        Bitmap mVideoFrameSizeBitmap;
        /// <summary>
        /// Bitmap at the control size, filled when resizing is on.
        /// </summary>
        Bitmap mParentCtrlSizeBitmap;
        /// <summary>
        /// Single-frame hand-off for live video: addBitmapToQueue replaces it and displayCallbackFn
        /// draws and disposes it, both under mLocker.
        /// </summary>
        Bitmap mDisplayFrameBitmap;

        /// <summary>
        /// RTSP session id to URL for the open stream, written to the session cache on load and
        /// closed in stopDecoding.
        /// </summary>
        Dictionary<string, string> mRTSPSessionInfo;
        /// <summary>
        /// Start of the current decode run, the time base of the FPS figure.
        /// </summary>
        DateTime mDtStartDecode;

        /// <summary>
        /// i is a field used as the loop index in setStreamIdx; mVideoStreamIdx is the first video
        /// stream found there, or -1.
        /// </summary>
        int i, mVideoStreamIdx;
        /// <summary>
        /// mNumBytes is the BGR24 buffer size; width, height and pixel format are copied from the
        /// codec context in setFrameInfo.
        /// </summary>
        int mNumBytes, mFrameWidth, mFrameHeight, mFramePixFmt;
        /// <summary>
        /// Out value from DecodeVideo: nonzero when the last packet completed a picture;
        /// pauseDecoding also reads it.
        /// </summary>
        int mFrameFinished = 0;

        /// <summary>
        /// Count of non-key frames seen after the first PictType 1 frame, until the next PictType 1
        /// frame closes the group.
        /// </summary>
        int mComputedGOPSize;
        /// <summary>
        /// GOP size getStartSecond actually uses, either the measured or the codec value.
        /// </summary>
        int mGOPSize;
        bool mIsGOPSizeComputed = false;

        /// <summary>
        /// False means decoding without painting: no display elements, no display thread and only 1
        /// ms between file packets.
        /// </summary>
        bool bDisplayVideo = true;
        /// <summary>
        /// Chooses the control-size conversion path in decode; set via ResizeImage and reset to
        /// false by every setFrameInfo.
        /// </summary>
        bool mDoResizing;

        /// <summary>
        /// Sleeping flags ask a thread to park in Sleep(Timeout.Infinite); each thread clears its
        /// own flag once interrupted.
        /// </summary>
        bool mIsDisplayThreadSleeping;
        /// <summary>
        /// Pause toggle; both threads check it after each pass and set their sleeping flag, so the
        /// next pass parks them.
        /// </summary>
        bool mIsPaused;
        bool mIsDecodeThreadSleeping;
        /// <summary>
        /// True after init; startDecoding and the buttons call init lazily while it is false.
        /// </summary>
        bool mIsInitialized;

        /// <summary>
        /// True while mDisplayFrameBitmap holds a live frame not yet drawn; guarded by mLocker.
        /// </summary>
        public bool mIsDisplayFrameAvailable;
        bool mIsLiveVideo;
        /// <summary>
        /// Cleared by startDecoding and set in the finally of doPacketDecode together with a
        /// PulseAll on mLocker.
        /// </summary>
        bool mIsDecodingDone;  //used to signal synchronization between display and decode threads
        /// <summary>
        /// Toggled by btnDisplay; when false displayCallbackFn fills mDrawRect instead of taking
        /// frames.
        /// </summary>
        bool mIsDisplayEnabled;
        /// <summary>
        /// Monitor object for the live hand-off, thread start and end signals and the UDP interrupt
        /// flag; created by init, so it is null before init runs.
        /// </summary>
        public Object mLocker;

        /// <summary>
        /// Volatile so the decode loop sees requests made on other threads; checked before each
        /// packet.
        /// </summary>
        volatile bool mAbortDecodeThread;
        /// <summary>
        /// Last decode error, read through DecoderErrFlag and reset each time a decode thread
        /// starts.
        /// </summary>
        volatile eDECODER_ERROR_FLAGS mDecoderErrFlag;

        /// <summary>
        /// Fires every mFPSTimerInterval seconds and recomputes mClientFPS; the decode loop
        /// disables it when reading ends.
        /// </summary>
        private System.Timers.Timer mFPSTimer;
        private int mClientFPS;
        private int mFPSTimerInterval;

        /// <summary>
        /// Frame rate and length of a file, computed in loadFile from stream duration and time
        /// base; not set for live streams.
        /// </summary>
        private double mFileFrameRate, mTotalSeconds;
        private int mFileTotalFrames;
        /// <summary>
        /// Result of the last loadFile; startDecoding and doPacketDecode do nothing for a file that
        /// failed to load.
        /// </summary>
        private bool mIsFileLoaded;
        /// <summary>
        /// False until a frame with PictType 1 is seen; addBitmapToQueue queues nothing before
        /// that.
        /// </summary>
        bool mFirstKeyFrameDecoded;

        string mAppRegPath;
        /// <summary>
        /// Location below regPath where RTSP session info is cached.
        /// </summary>
        string mSessionInfoCachePath;
        bool mUDPReadInterruptCBEnabled;
        /// <summary>
        /// Input name kept for the decode thread start log.
        /// </summary>
        string pbFileName;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button btnOpen;
        private System.Windows.Forms.Button btnPlay;
        private System.Windows.Forms.Button btnPause;
        private System.Windows.Forms.Button btnStop;
        private System.Windows.Forms.Button btnStep;
        private System.Windows.Forms.ComboBox cmbPlaySpeed;
        private System.Windows.Forms.TextBox txtBoxLiveURL;
        private System.Windows.Forms.Label lblLiveURL;
        private System.Windows.Forms.Button btnDisplay;

        #region Events

        /// <summary>
        /// Seek event which specifies the frame number to be played
        /// </summary>

        public event SeekFrameDelegate OnSeekFrame;

        /// <summary>
        /// Event that fires when the file/stream has been successfully opened and parsed
        /// </summary>
        
        [Category("Custom"), Description("Fires when the file/stream has been successfully openend and parsed")]

        public event EventHandler<EventArgs> OnFileParsed;
        #endregion

        // Constructor
        public VEMpeg4DecoderCtrl()
        {
            // Only the child controls are built here; decoder state comes from init, which must
            // run before loadFile.
            InitializeComponent();
            mIsDisplayEnabled = true;
            mIsInitialized = false;
        }

        /// <summary>
        /// Initializes various class fields with default values and registers the appropriate classes
        /// to decode the video.
        /// </summary>
        
        public void init(bool pbDisplayVideo, string regPath)
        {
            // Read later for decode pacing, the live display hand-off and startDisplayThread.
            bDisplayVideo = pbDisplayVideo;
            //Register and initialize avCodecDn
            AvDnUtils.RegisterAll();

            // Display elements need this control's Graphics, so they are built only when video is
            // shown.
            if (pbDisplayVideo)
                //Get the current ctrl
                initDisplayElements();
            
            //Set playback speed here...
            mDecodeSpeed = DEFAULT_DECODE_SPEED;
            mPlaybackSpeed = DEFAULT_PLAYBACK_SPEED;
            mIsLiveVideo = false;
            // The queue object also serves as the lock for every producer and consumer.
            mVideoFrameQueue = new Queue<VideoFrame>(VIDEO_FRAME_QUEUE_CAPACITY);
            // Created here rather than in the constructor, so code that locks it cannot run before
            // init.
            mLocker = new Object();
            lock (mLocker)
            {
                mUDPReadInterruptCBEnabled = false;
            } 

            mAppRegPath = regPath;
            // Session cache location shared by loadFile, stopDecoding and isRTSPUrlCached.
            mSessionInfoCachePath = regPath + @"\Options";
            mRTSPSessionInfo = new Dictionary<string, string>();

            mFPSTimerInterval = 3;
            // Interval in ms: 3 × 1000 = 3000.
            mFPSTimer = new System.Timers.Timer(mFPSTimerInterval * 1000);
            mFPSTimer.Elapsed += new ElapsedEventHandler(mFPSTimer_Elapsed);

            mIsFileLoaded = false;
            mIsInitialized = true;
        }

        /// <summary>
        /// Terminate the decoding process explicitly when needed.
        /// </summary>
        
        public void finish()
        {
            // Wraps stopDecoding so teardown errors are only logged.
            try
            {
                stopDecoding();
            }
            catch (Exception e)
            {
                CommonLib.logError(MODULE_NAME, "finish", e);
            }
        }

        /// <summary>
        /// Resets all the various class resources and decoding/playback resources. 
        /// </summary>
       
        public void resetBuffers()
        {
            // Releases in order the native buffer, frames, decoder, packet, input and queued
            // bitmaps; each step has its own try, so a failed release is logged and the rest still
            // run.
            Exception e;

            if (mVideoFrameBuffer != IntPtr.Zero)
            {
                try
                {
                    Marshal.FreeHGlobal(mVideoFrameBuffer);
                    // Set to zero so a repeated call skips FreeHGlobal.
                    mVideoFrameBuffer = new IntPtr(0);
                }
                catch (Exception exc)
                {
                    e = exc;
                    CommonLib.logError(MODULE_NAME, "resetBuffers: FreeHGlobal(mVideoFrameBuffer) failed", e);
                }
            }
            if (mFrameRGB != null)
            {
                try
                {
                    mFrameRGB.Free(); 
                    mFrameRGB = null;
                }
                catch (Exception exc)
                {
                    e = exc;
                    CommonLib.logError(MODULE_NAME, "resetBuffers: mRGBFrame.Free() failed", e);
                }
            }
            if (mFrame != null)
            {
                try
                {
                    mFrame.Free();
                    mFrame = null;
                }
                catch (Exception exc)
                {
                    e = exc;
                    CommonLib.logError(MODULE_NAME, "resetBuffers: mFrame.Free() failed", e);
                }
            }
            if (mCodecCtx != null)
            {
                try
                {
                    // Flushing first drops any pictures the decoder still holds before Close.
                    mCodecCtx.FlushBuffers();
                }
                catch (Exception exc)
                {
                    e = exc;
                    CommonLib.logError(MODULE_NAME, "resetBuffers: mCodecCtx.FlushBuffers failed", e); 
                }
                try
                {
                    #region critical
                    lock (sDecoderGlobalMutex)
                    {
                        // Balances the increment made before OpenDecoder in loadFile, under the
                        // same static lock.
                        sCodecCtxUsageCtr -= 1;
                        CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "loadFile", "avcodec_close " + sCodecCtxUsageCtr);
                        int status = mCodecCtx.Close();
                        // A negative status is only logged; the context is dropped regardless.
                        if (status < 0)
                        {
                            CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "resetBuffers",
                            "THREAD SYNC ERR: CodecContext close status = " + status);
                        }
                    }
                    #endregion
                }
                catch (Exception exc)
                {
                    e = exc;
                    CommonLib.logError(MODULE_NAME, "resetBuffers: mCodecCtx.Close failed", e); 
                }

                mCodecCtx = null;
            }


            if (mPacket != null)
            {
                try
                {
                    mPacket.Free();
                }
                catch (Exception exc)
                {
                    e = exc;
                    CommonLib.logError(MODULE_NAME, "resetBuffers: mPacket.Free() failed ", e);
                }
            }

            
            if (mFormatCtx != null)
            {
                try
                {
                    // The UDP read interrupt callback is registered only for live inputs, so only
                    // those free it.
                    if (mIsLiveVideo)
                        mFormatCtx.FreeUDPReadInterruptCB();
                }
                catch (Exception exc)
                {
                    e = exc;
                    CommonLib.logError(MODULE_NAME, "resetBuffers: mFormatCtx.FreeUDPReadInterruptCB()failed ", e);
                }

                try
                {
                    mFormatCtx.CloseInputFile();
                    CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "resetBuffers", "Input file/stream closed");
                }
                catch (Exception exc)
                {
                    e = exc;
                    CommonLib.logError(MODULE_NAME, "resetBuffers: mFormatCtx.CloseInputFile()failed ", e);
                }

                mFormatCtx = null;
            }

            // clearVideoQueue disposes each queued bitmap; frames a caller already dequeued are
            // not touched.
            if (mVideoFrameQueue != null && mVideoFrameQueue.Count > 0)
            {
                try
                {
                    clearVideoQueue();
                }
                catch (Exception exc)
                {
                    e = exc;
                    CommonLib.logError(MODULE_NAME, "mVideoFrameQueue.Clear() failed", e); 
                }
            }
        }

        /// <summary>
        /// Loads the user selected file from disk.
        /// </summary>
        
        public bool loadFile(string filename, int ctrlW, int ctrlH)
        {
            // Open video file
            bool loadFlag = false;
            // Kept for the decode thread start log.
            pbFileName = filename;
            // Stops any previous decode and display thread and frees the previous input before the
            // fields are overwritten.
            stopDecoding();


            
            if (filename.Trim().ToLower().Contains("rtsp://"))
            {
                txtBoxLiveURL.Text = filename;
                mIsLiveVideo = true;
            }
            else
            {
                mIsLiveVideo = false;
            }
            
            try
            {
                mFormatCtx = new AvDnFormatContext(filename);
                // A zero pointer means the input did not open; the method then returns false
                // without calling resetBuffers.
                if (mFormatCtx.GetPtr() != IntPtr.Zero)
                {
                    if (mIsLiveVideo)
                    {
                        // Clears the interrupt state and the flag set by setUDPInterruptState so
                        // an earlier interrupt does not cancel this load.
                        mFormatCtx.interrupt_state = 0;
                        mUDPReadInterruptCBEnabled = false;
                        // After the callback is registered the session id goes into
                        // mRTSPSessionInfo; Dictionary.Add throws on a repeated id, and the catch
                        // below then frees everything and returns false.
                        mFormatCtx.SetUDPReadInterruptCB();

                        //Add RTSP session info to cache.
                        this.mRTSPSessionInfo.Add(mFormatCtx.FindRTSPSessionId(), filename);
                        // Writes the session map to the cache under mSessionInfoCachePath.
                        CommonNetworkingLib.addRTSPSessionInfoToCache(mRTSPSessionInfo, mSessionInfoCachePath, true);

                        //Notify possible listener(s).
                        if (OnFileParsed != null)
                        {
                            // Listeners get null sender and args, and hear of the stream before
                            // its stream info is probed.
                            OnFileParsed(null, null);
                        }

                        //Get RTP client port numbers.
                        int[] rtpClientPorts = mFormatCtx.FindRTPClientPorts();
                    }

                    //Find Video Stream
                    lock (sDecoderGlobalMutex)
                    {
                        // Probing runs under the static lock, one control at a time.
                        if (mFormatCtx.FindStreamInfo() < 0)
                        {
                            throw new Exception("Couldn't find stream info");
                        }
                    }

                    // A call to setUDPInterruptState with a state above zero during probing sets
                    // the flag; the exception routes the load into resetBuffers.
                    if (mIsLiveVideo)
                    {
                        lock (mLocker)
                        {
                            if (mUDPReadInterruptCBEnabled)
                            {
                                throw new Exception("Stream loading interrupted by UDP interrupt cb");
                            }
                        }
                    }


                    //Assign video stream index
                    setStreamIdx();
                    mCodecCtx = mFormatCtx.GetCodecContextForStream(mVideoStreamIdx);

                    // The counter rises before OpenDecoder, so a failed open is still balanced by
                    // the decrement in resetBuffers.
                    lock (sDecoderGlobalMutex)
                    {
                        //Find Decoder
                        sCodecCtxUsageCtr += 1;
                        CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "loadFile", "avcodec_open " + sCodecCtxUsageCtr);
                        if (mCodecCtx.OpenDecoder() < 0)
                        {
                            throw new Exception("couldn't open decoder");
                        }
                    }

                    mVideoStream = mFormatCtx.GetStream(mVideoStreamIdx);
                    // File timing is derived only when TimeBase is positive; live streams and
                    // files without a time base go straight to setFrameInfo.
                    if (mIsLiveVideo == false && mVideoStream.TimeBase > 0)
                    {
                        mFileTotalFrames = Convert.ToInt32(mVideoStream.NumberOfFrames);
                        if (mVideoStream.Duration > 0)
                        {
                            // Example: Duration 900000 with TimeBase 1/90000 gives 10 s; 300
                            // frames then give 30 fps.
                            mTotalSeconds = mVideoStream.Duration * mVideoStream.TimeBase;
                            // Clips shorter than a second leave loadFlag false.
                            if (mTotalSeconds >= 1)
                            {
                                mFileFrameRate = mVideoStream.NumberOfFrames / mTotalSeconds;

                                //A recorded 1990x1080, 30.6439 fps video, when decoding a
                                //1 sec burst, 30 frames expected, 31 frames are decoded.
                                //Condition [fps:29.97 ==> 30 frames] did fail [1/29.97]
                                //so changed the logic here to more-or-less fix the issue by rounding the fps.
                                if (mFileFrameRate < 31)
                                {
                                    // Rates from 30 up to 31 are cut to 30, e.g. 30.64 becomes 30;
                                    // rates of 31 or more leave loadFlag false with the input open
                                    // until the next stopDecoding.
                                    if (mFileFrameRate > 30)
                                    {
                                        mFileFrameRate = 30;
                                    }
                                    setFrameInfo(ctrlW, ctrlH);
                                    loadFlag = true;
                                }
                                else
                                {
                                    CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "loadFile",
                                        "Clip with fps = " + mFileFrameRate + " encountered");
                                }
                            }
                        }
                        else
                        {
                            // Zero duration leaves the file unloaded with a frame rate of 0.
                            mFileFrameRate = 0.0;
                        }
                    }
                    else
                    {
                        // Live input or no time base: frames are set up without duration, rate or
                        // frame count.
                        setFrameInfo(ctrlW, ctrlH);
                        loadFlag = true;
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure in the steps above frees whatever was opened.
                CommonLib.logError(MODULE_NAME, "loadFile", e);
                resetBuffers();
            }

            // startDecoding and doPacketDecode check this flag.
            mIsFileLoaded = loadFlag;
            return loadFlag;
        }

        /// <summary>
        /// This function is used to retrieve packets from the format context object and submit the packets
        /// for individual frame decoding. NOTE: Decoding is done but the newly decoded frames are not resized to the 
        /// appropriate (video control's) size at this point. Image resizing is done as part of the display process 
        /// since it requires color conversion from YUV to RGB for the frames.
        /// </summary>

        public void doPacketDecode()
        {
            // Runs on mDecodeThread; counters start at zero for each run.
            mDecodedFrameCtr = 0;
            int packetCtr = 0;
            int aveCtr = 0;
            // Before the loop the thread pulses mLocker so hasThreadStarted wakes early; this
            // needs the mLocker created by init.
            mFirstKeyFrameDecoded = false;

            //Notification of thread start for waiting threads
            lock (mLocker) { Monitor.PulseAll(mLocker); }

            try
            {
                // Nothing is decoded unless the input is live or loaded; the finally still marks
                // decoding done.
                if (mIsLiveVideo == true || mIsFileLoaded == true)
                {
                    mDtStartDecode = DateTime.Now;
                    
                    //If we are decoding a live video (RTSP), mDecodedFrameCtr should NOT be zeroed
                    //because if a decode thread is aborted in the middle of decoding the video, this
                    //routine does a seek and starts decoding. In this case, we would lose the Frame Count information
                    //when this thread starts decoding
                    if (mIsLiveVideo == false)
                    {
                        mDecodedFrameCtr = 0;
                    }
                    
                    
                    bool isLoopRunning = true;
                    while (isLoopRunning)
                    {
                        // Abort requests from stopDecoding, AbortDecoder or a failed color
                        // conversion take effect here, before the next read.
                        if (mAbortDecodeThread) break;
                        
                        try
                        {
                            // A negative read result, at end of input or on a read error, ends the
                            // loop and stops the FPS timer.
                            if (mFormatCtx.ReadFrame(mPacket) < 0)
                            {
                                isLoopRunning = false;
                                mFPSTimer.Enabled = false;
                            }
                            else
                            {
                                // For files, a video packet later than mEndTimestamp ends
                                // decoding; the finally still frees that packet.
                                if (isEndTimeReached() == true) break;
                                
                                // Normal path; the other branch parks the thread while paused.
                                if (mIsDecodeThreadSleeping == false)
                                {
                                    if (decode())
                                    {
                                        // Only frames that passed through addBitmapToQueue are
                                        // counted.
                                        Interlocked.Increment(ref mDecodedFrameCtr);
                                    }

                                    try
                                    {
                                        // File pacing: mDecodeSpeed (20 ms) per packet when
                                        // displaying, 1 ms headless; live packets are read back to
                                        // back.
                                        if (mIsLiveVideo == false)
                                        {
                                            if (bDisplayVideo)
                                            {
                                                Thread.Sleep(mDecodeSpeed);
                                            }
                                            else
                                            {
                                                Thread.Sleep(1);
                                            }
                                        }
                                    }
                                    catch (ThreadInterruptedException)
                                    {
                                        // An Interrupt sent while the thread was not parked lands
                                        // in this sleep; the thread simply continues.
                                        mIsDecodeThreadSleeping = false;
                                    }
                                    catch (ThreadAbortException e)
                                    {
                                        isLoopRunning = false;
                                        CommonLib.logError(MODULE_NAME, "doPacketDecode: Decoder Thread Aborted", e);
                                    }
                                }
                                else
                                {
                                    //Notify if anyone is waiting.
                                    lock (this)
                                    {
                                        // Wakes any thread waiting on this object before the
                                        // decode thread parks.
                                        Monitor.Pulse(this);
                                    }

                                    //Wait to resume
                                    try
                                    {
                                        // Parks until pauseDecoding, displayCallbackFn or
                                        // stopDecoding calls Interrupt.
                                        Thread.Sleep(Timeout.Infinite);
                                    }
                                    catch (ThreadInterruptedException)
                                    {
                                        mIsDecodeThreadSleeping = false;
                                        // The packet read just before parking is decoded after
                                        // wake-up, so it is not lost across a pause; skipped when
                                        // an abort is pending.
                                        if (mAbortDecodeThread == false && decode())
                                        {
                                            Interlocked.Increment(ref mDecodedFrameCtr);
                                        }
                                    }
                                    catch (ThreadAbortException)
                                    {
                                        isLoopRunning = false;
                                    }
                                }

                                lock (this)
                                {
                                    // Checked after every packet, so a pause takes effect on the
                                    // next packet, when the sleeping branch is reached.
                                    if (mIsPaused == true)
                                    {
                                        mIsDecodeThreadSleeping = true;
                                    }
                                }

                                packetCtr++;
                            }
                        }
                        catch (AccessViolationException e)
                        {
                            // Access violations from the native side are logged and the loop goes
                            // on with the next packet.
                            CommonLib.logError(MODULE_NAME, "doPacketDecode: Packet Ctr " + packetCtr +
                                " AVE Ctr: " + aveCtr, e);
                        }
                        finally
                        {
                            // The packet is freed after every pass, decoded or not.
                            mPacket.Free();

                            if (aveCtr > 100)
                            {
                                isLoopRunning = false;
                                mFPSTimer.Enabled = false;
                            }
                        }
                    }

                    if (mDecodedFrameCtr > 0)
                        CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "doPacketDecode()", "Decoding Finished by Thread "
                            + Thread.CurrentThread.ManagedThreadId + " - Total Num frames decoded = " + mDecodedFrameCtr.ToString());
                }
            }
            catch (ThreadAbortException e)
            {
                CommonLib.logError(MODULE_NAME, "doPacketDecode", e);
            }
            catch (ArgumentOutOfRangeException ae1)
            {
                CommonLib.logError(MODULE_NAME, "doPacketDecode", ae1);
            }
            catch (NullReferenceException ne)
            {
                CommonLib.logError(MODULE_NAME, "doPacketDecode", ne);
            }
            finally
            {
                lock (mLocker)
                {
                    // Signals startDecoding, which may be waiting for an old thread to finish
                    // before it starts a new one.
                    mIsDecodingDone = true;
                    Monitor.PulseAll(mLocker);
                }
            } 
        }

        /// <summary>
        /// Explicit call to start the decoder thread - used for decoding live video from Network.
        /// </summary>
        /// <param name="Url"></param>
        
        public void startDecoding(string Url)
        {
            try
            {
                // Live start: no seek, a decode thread is launched at once.
                startDecodeThread();
                // Resuming from pause wakes both parked threads.
                if (mIsPaused == true)
                {
                    mDecodeThread.Interrupt();
                    mDisplayThread.Interrupt();
                    mIsPaused = false;
                }
            }
            catch (NullReferenceException e)
            {
                CommonLib.logError(MODULE_NAME, "startDecoding", e);
            }
            catch (ArgumentOutOfRangeException e)
            {
                CommonLib.logError(MODULE_NAME, "startDecoding", e);
            }
        }

        /// <summary>
        /// Function used to seek to a specific frame for decoding and playback
        /// </summary>
        
        public bool startDecoding(int startSecond, int endSecond, bool seekDirection)
        {
            // True only when a new decode thread was seen running.
            bool launchDecoding = false;
            // Cleared before any wait below, so only a decode thread finishing from now on can set
            // it.
            mIsDecodingDone = false;
            try
            {
                // Lazy init with the stored registry path for callers that skipped init.
                if (mIsInitialized == false)
                {
                    init(true, mAppRegPath);
                    mIsInitialized = true;
                }
                if (mIsFileLoaded == true)
                {
                    // Only a decode thread that has not started, has stopped or is aborting counts as
                    // not running here, so a new seek can go ahead.
                    if (isThreadRunning(mDecodeThread) == false)
                    {
                        // Both bounds are seconds; the requested start is kept here while the seek
                        // target moves earlier.
                        mStartTimestamp = startSecond;
                        mEndTimestamp = endSecond;

                        // Example: a start of 10 s with a 30-frame GOP at 30 fps seeks to 8 s;
                        // frames from 8 to 10 s are decoded and dropped by ignoreFrame.
                        startSecond = (startSecond > 0) ? getStartSecond(startSecond) : 0;

                        // False gives seek_flag -1.
                        SeekInfo seekInfo = new SeekInfo(startSecond, false);
                        if (seekToFrame(seekInfo) == false)
                        {
                            CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "startDecoding",
                                "Seek to " + startSecond + " failed in Thread " + Thread.CurrentThread.ManagedThreadId);
                            return false;
                        }

                        int numChecks = 0;
                        // A thread that started between the first check and here is asked to abort
                        // and waited for.
                        if (mDecodeThread != null && isThreadRunning(mDecodeThread) == true)
                        {
                            CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "startDecoding", "SYNCHRONIZATION WARNING!!!! " +
                                "Decoder is still running. Aborting from Thread " + Thread.CurrentThread.ManagedThreadId);

                            //Possible deadlock.
                            AbortDecoder();

                            // Up to 21 waits of 500 ms for doPacketDecode's finally; if the count
                            // runs out, numChecks ends at 21 and no new thread starts.
                            lock (mLocker)
                            {
                                while (mIsDecodingDone == false)
                                {
                                    if (numChecks > DECODE_THREAD_START_POLLING_CTR) break;

                                    Monitor.Wait(mLocker, DECODE_THREAD_START_WAIT_TIMEOUT);

                                    numChecks++;
                                }
                            }
                        }
                            
                        if (numChecks <= DECODE_THREAD_START_POLLING_CTR)
                        {
                            startDecodeThread();
                            // hasThreadStarted waits up to 20 times for the new thread to be
                            // running.
                            launchDecoding = hasThreadStarted(mDecodeThread);
                        }
                        else
                        {
                            CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "startDecoding",
                                "Did not start decoding since numChecks = " + numChecks);
                        }
                    }
                }
            }
            catch (NullReferenceException e)
            {
                CommonLib.logError(MODULE_NAME, "startDecoding", e);
            }
            catch (ArgumentOutOfRangeException e)
            {
                CommonLib.logError(MODULE_NAME, "startDecoding", e);
            }
            return launchDecoding;
        }

        /// <summary>
        /// Explicitly start decode thread
        /// </summary>
        
        private void startDecodeThread()
        {
            // Flags are reset before the thread starts so it does not see the previous run's abort
            // or error.
            mAbortDecodeThread = false;
            mDecoderErrFlag = eDECODER_ERROR_FLAGS.NO_ERROR;
            mDecodeThread = new Thread(doPacketDecode);
            mIsDecodeThreadSleeping = false;
            // Background thread, so it does not keep the process alive.
            mDecodeThread.IsBackground = true;
            mDecodeThread.Name = "doPacketDecode";
            CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "startDecodeThread - Starting Thread ",
                mDecodeThread.ManagedThreadId + " for " + pbFileName);
            mDecodeThread.Start();
        }

        /// <summary>
        /// Stop live video decoding - called by the Media Panel UI.
        /// </summary>

        public bool stopDecoding()
        {
            // True only if a started decode thread exited within the join timeout.
            bool isThreadTerminated = false;
            try
            {
                if (mDecodeThread != null)
                {
                    // An unstarted thread cannot be joined and is left alone.
                    if (mDecodeThread.ThreadState != System.Threading.ThreadState.Unstarted)
                    {
                        //Ask the thread to stop
                        mAbortDecodeThread = true;
                        // interrupt_state is raised for the length of the join and cleared
                        // afterwards; it is the same field setUDPInterruptState writes.
                        mFormatCtx.interrupt_state = 1;
                        // A parked thread would never reach the abort check, so it is interrupted.
                        if (mIsDecodeThreadSleeping)
                        {
                            mDecodeThread.Interrupt();
                        }

                        isThreadTerminated = mDecodeThread.Join(DECODER_THREAD_JOIN_TIMEOUT);
                        CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "stopDecoding: ThreadId " + 
                            mDecodeThread.ManagedThreadId, " Thread termination status = " + isThreadTerminated);
                        mFormatCtx.interrupt_state = 0;
                        // The reference is dropped even after a timed-out join.
                        mDecodeThread = null;
                    }
                }

                // Native objects are released after the join, so a thread that exited in time no
                // longer uses them.
                resetBuffers();

                // Sessions recorded in loadFile are closed and forgotten.
                if (mRTSPSessionInfo != null && mRTSPSessionInfo.Count > 0)
                {
                    CommonNetworkingLib.closeRTSPSessions(mRTSPSessionInfo, mSessionInfoCachePath, true);
                    mRTSPSessionInfo.Clear();
                }

                if (mDisplayThread != null)
                {
                    if (mDisplayThread.ThreadState != System.Threading.ThreadState.Unstarted)
                    {
                        //Display thread doesnt run into deadlocks, wait indefinitely here
                        mDisplayThread.Abort();
                        // Waits without a timeout for the aborted display thread.
                        mDisplayThread.Join();
                    }
                }
            }
            catch (Exception e)
            {
                CommonLib.logError(MODULE_NAME, "stopDecoding", e);
            }

            return isThreadTerminated;
        }

        /// <summary>
        /// Pause decoding.
        /// </summary>
        
        public void pauseDecoding()
        {
            // Toggled first: a thread woken by Interrupt checks mIsPaused and would sleep again
            // while it still reads true.
            mIsPaused = !mIsPaused;
            if (mIsPaused == true)
            {
                // Only after a completed picture are both threads flagged to park at once;
                // otherwise each sets its own flag from mIsPaused after its next pass.
                if (mFrameFinished != 0)
                {
                    mIsDecodeThreadSleeping = true;
                    mIsDisplayThreadSleeping = true;
                }
                // A display thread still waiting for a live frame is woken to go to sleep, so the
                // frames that Step decodes are drawn by Step.
                if (mDisplayThread != null)
                {
                    mDisplayThread.Interrupt();
                }
            }
            else
            {
                if (mDecodeThread != null)
                {
                    // Interrupt ends Sleep(Timeout.Infinite) in a parked thread; for a thread not
                    // blocked it takes effect at its next Sleep or Wait.
                    mDecodeThread.Interrupt();
                }
                mDisplayThread.Interrupt();
            }
        }

        /// <summary>
        /// Returns the next decoded frame from the queue, or null if none is available.
        /// </summary>
        /// <returns></returns>
        
        public VideoFrame getCurrentDecodedImg()
        {
            // Takes the oldest frame under the queue lock the decoder also uses; the queue holds
            // no reference to it afterwards.
            try
            {
                if (mVideoFrameQueue != null)
                {
                    lock (mVideoFrameQueue)
                    {
                        if (mVideoFrameQueue.Count > 0)
                        {
                            VideoFrame videoFrame = mVideoFrameQueue.Dequeue();
                            return videoFrame;
                        }
                    }
                }
            }
            catch (NullReferenceException e)
            {
                CommonLib.logError(MODULE_NAME, "getCurrentDecodedImg", e);
            }
            // Null when the queue is empty or init has not run.
            return null;
        }

        public void AbortDecoder()
        {
            // Only sets the flag; the decode thread stops at its next packet, and a parked thread
            // stays parked until interrupted.
            mAbortDecodeThread = true;
        }

        /// <summary>
        /// Frees up the UDP interrupt registration for avformat context.
        /// - Sets the UDP interrupt state
        /// </summary>
        /// <param name="state"></param>
        
        public void setUDPInterruptState(int state)
        {
            // Written straight into the format context when one exists.
            if (mFormatCtx != null)
            {
                mFormatCtx.interrupt_state = state;
            }

            lock (mLocker)
            {
                // Any state above zero marks the load as interrupted; loadFile checks this after
                // stream probing.
                mUDPReadInterruptCBEnabled = ((state > 0) ? true : false);
            }
        }

        public void clearFileParsedEventHandlers()
        {
            // Assigning null removes every subscriber at once.
            OnFileParsed = null;
        }

        /// <summary>
        /// Decode function which submits a current packet received from the network for decoding.
        /// It resizes the video frames (color conversion from YUV to RGB is separately done when required)
        /// </summary>
        
        private bool decode()
        {
            // True only when a picture completed, passed ignoreFrame, converted and went through
            // addBitmapToQueue.
            bool decodeRes = false;
            int packetStreamIdx = mPacket.StreamIndex;

            // Packets of other streams are skipped.
            if (packetStreamIdx == mVideoStreamIdx)
            {
                //Possibly deadlock
                mCodecCtx.DecodeVideo(mFrame, mPacket, out mFrameFinished);
                
                if (mFrameFinished != 0)
                {
                    // ignoreFrame also updates key-frame and GOP tracking, so it runs for every
                    // finished picture.
                    if (ignoreFrame().Equals(false))
                    {
                        try
                        {
                            bool colorRes = false;
                            // Resizing path: convert to BGR24 in mFrameRGB, then scale into the
                            // control-size bitmap; otherwise the frame is written at its own size.
                            if (isResizingNeeded().Equals(true))
                            {
                                if (mFrameRGB.ConvertToBGR(mFrame, mFramePixFmt, mFrameWidth, mFrameHeight)) 
                                {
                                    // Each path reuses one bitmap for every frame, which is why
                                    // addBitmapToQueue clones it.
                                    mDecodedFrameBitmap = mParentCtrlSizeBitmap;
                                    colorRes = mFrameRGB.SetBitmap(mFrameWidth, mFrameHeight, Av.PIX_FMT_BGR24,
                                    mDecodedFrameBitmap, mDecodedFrameBitmap.Width, mDecodedFrameBitmap.Height);
                                }
                            }
                            else
                            {
                                mDecodedFrameBitmap = mVideoFrameSizeBitmap;
                                colorRes = mFrame.SetBitmap(mFramePixFmt, mDecodedFrameBitmap, mFrameWidth, mFrameHeight);
                            }

                            // A failed conversion sets the error flag and stops the thread at its
                            // next loop check; decode returns false.
                            if (colorRes) 
                            {
                                addBitmapToQueue(mDecodedFrameBitmap, ref decodeRes);
                            }
                            else
                            {
                                CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "decode", 
                                    "Color conversion failed, Codec pixfmt = " + mFramePixFmt + "....Aborting");

                                mDecoderErrFlag = eDECODER_ERROR_FLAGS.COLOR_CONVERSION_FAILED;
                                mAbortDecodeThread = true;
                            }
                        }
                        catch (AccessViolationException avExc)
                        {
                            // Exceptions during conversion are logged and the frame is dropped
                            // with decodeRes false.
                            CommonLib.logError(MODULE_NAME, "decode", avExc); 
                        }
                        catch (NullReferenceException nExc)
                        {
                            CommonLib.logError(MODULE_NAME, "decode", nExc);
                        }
                        catch (Exception exc)
                        {
                            CommonLib.logError(MODULE_NAME, "decode", exc);
                        }
                    }
                }
            }

            return decodeRes;
        }

        bool isResizingNeeded()
        {
            // Read under mLocker because ResizeImage can change it from another thread.
            lock(mLocker)
            {
                return mDoResizing;
            }
        }
        
        /// <summary>
        /// Checks if the end time has been reached (during decode)
        /// </summary>
        /// <returns></returns>
        
        bool isEndTimeReached()
        {
            // Live streams have no end time.
            bool retVal = false;
            if (mIsLiveVideo == false)
            {
                if (mPacket.StreamIndex == mVideoStreamIdx)
                {
                    // Example: TimeBase 1/90000 and pts 900000 give 10 s, which ends a run whose
                    // end is 9 s.
                    double timestamp = mVideoStream.TimeBase * mPacket.PtsVal;
                    if (timestamp > mEndTimestamp)
                    {
                        retVal = true;
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// Checks if the RTSP session info corresponding given url is cached;
        /// </summary>
        /// <param name="url"></param>
        /// <returns></returns>
        
        string isRTSPUrlCached(string url)
        {
            // Returns the cached session id whose URL matches after trimming, ignoring case; null
            // when none matches or the cache is empty.
            string result = null;
            
            Dictionary<string, string> rtspSessionInfo = CommonNetworkingLib.getCachedRTSPSessionInfo(mSessionInfoCachePath);
            if (rtspSessionInfo != null && rtspSessionInfo.Count > 0)
            {
                foreach (string key in rtspSessionInfo.Keys)
                {
                    string URL = rtspSessionInfo[key];
                    if (string.Compare(url.Trim(), URL.Trim(), true) == 0)
                    {
                        result = key;
                        break;
                    }
                }
            }
            
            return result;
        }
        
        /// <summary>
        /// This function determines if the current packet should be decoded or ignored
        /// </summary>
        /// <returns></returns>
       
        bool ignoreFrame()
        {
            // Live frames are never skipped and do no GOP tracking here.
            if (mIsLiveVideo == true) return false;

            // Seconds of this packet, kept for addBitmapToQueue.
            mCurrentTimestamp = mVideoStream.TimeBase * mPacket.PtsVal;

            if (mFirstKeyFrameDecoded == false)
            {
                if (mFrame.PictType == 1)
                {
                    mFirstKeyFrameDecoded = true;
                }
            }

            // GOP measuring: after the first PictType 1 frame, other frames are counted until the
            // next PictType 1 frame; e.g. types 1, 2, 2, 2, 1 count 3 and mark the size computed.
            if (GOPSizeComputed == false)
            {
                if (mFrame.PictType == 1)
                {
                    //Computed GOP size is set somehow to an extremely large value!
                    //At this point, dont care, just check if computed GOP size > 0
                    if (mComputedGOPSize > 0)
                    {
                        GOPSizeComputed = true;
                    }
                }
                else
                {
                    if (mFirstKeyFrameDecoded == true)
                    {
                        mComputedGOPSize++;
                    }
                }
            }

            // Frames before the requested start, decoded only as seek pre-roll, are dropped.
            if (mCurrentTimestamp < mStartTimestamp)
            {
                return true;
            }

            return false;

        }
        
        /// <summary>
        /// Instantiates a new bitmap based on the status of the queue
        /// </summary>
        /// <returns></returns>
        
        Bitmap getVideoFrameBitmap()
        {
            // For live video with a pool, picks a pooled bitmap by queue length and grows the pool
            // when needed; otherwise allocates a new frame-size bitmap.
            Bitmap bmp = null;

            if (mIsLiveVideo == true && mVideoFrameBitmapArr != null)
            {
                lock (mVideoFrameQueue)
                {
                    if (mVideoFrameQueue.Count == 0)
                    {
                        if (mVideoFrameBitmapArr.Count == 0)
                        {
                            bmp = new Bitmap(mFrameWidth, mFrameHeight, PixelFormat.Format24bppRgb);
                            mVideoFrameBitmapArr.Add(bmp);
                        }
                        else
                        {
                            bmp = mVideoFrameBitmapArr[0];
                        }
                    }
                    else
                    {
                        if (mVideoFrameBitmapArr.Count > mVideoFrameQueue.Count)
                        {
                            // Example: with 1 queued frame and 3 pooled bitmaps, element 2 is
                            // used.
                            bmp = mVideoFrameBitmapArr[mVideoFrameQueue.Count + 1];
                        }
                        else
                        {
                            bmp = new Bitmap(mFrameWidth, mFrameHeight, PixelFormat.Format24bppRgb);
                            mVideoFrameBitmapArr.Add(bmp);
                        }
                    }
                }
            }
            else
            {
                bmp = new Bitmap(mFrameWidth, mFrameHeight, PixelFormat.Format24bppRgb);
            }

            return bmp;
        }

        /// <summary>
        /// Adds the decoded frame (as a bitmap) to the class queue instance
        /// </summary>
        /// <param name="frmBmp"></param>
       
        void addBitmapToQueue(Bitmap frmBmp, ref bool frameDecoded)
        {
            // File frames are stamped with the packet pts, live frames with the decoded frame
            // count.
            long timebase = 0;
            if (mIsLiveVideo == false)
            {
                timebase = mPacket.PtsVal;
            }
            else
            {
                timebase = mDecodedFrameCtr;
            }

            // Key-frame detection is repeated here because ignoreFrame returns early for live
            // video.
            if (mFirstKeyFrameDecoded == false)
            {
                if (mFrame.PictType == 1)
                {
                    mFirstKeyFrameDecoded = true;
                }
            }

            // Frames before the first key frame are not queued, yet frameDecoded is still set, so
            // they are counted.
            if (mFirstKeyFrameDecoded == true)
            {
                if (mIsLiveVideo == true)
                {
                    // Cloned because frmBmp is refilled by the next decoded frame.
                    Bitmap frmBmpClone = frmBmp.Clone() as Bitmap;
                    if (frmBmpClone != null)
                    {
                        VideoFrame videoFrame = new VideoFrame(timebase, frmBmpClone);
                        lock (mVideoFrameQueue)
                        {
                            // At most two live frames wait; a newer clone beyond that is disposed,
                            // so the queue keeps the older frames.
                            if (mVideoFrameQueue.Count < VIDEO_FRAME_QUEUE_MAX_FRAMES)
                            {
                                mVideoFrameQueue.Enqueue(videoFrame);
                            }
                            else
                            {
                                frmBmpClone.Dispose();
                            }
                        }
                        if (bDisplayVideo)
                        {
                            lock (mLocker)
                            {
                                // A frame the display has not drawn is replaced by the newer one.
                                mDisplayFrameBitmap.Dispose();
                                mDisplayFrameBitmap = frmBmp.Clone() as Bitmap;
                                mIsDisplayFrameAvailable = true;
                                // Wakes displayCallbackFn waiting for a live frame.
                                Monitor.PulseAll(mLocker);
                            }
                        }
                    }
                }
                else
                {
                    // File frames are queued without a cap, paced only by the decode thread's
                    // sleep.
                    Bitmap frmBmpClone = frmBmp.Clone() as Bitmap;
                    if (frmBmpClone != null) 
                    {
                        VideoFrame videoFrame = new VideoFrame(timebase, frmBmpClone);
                        // PictType is stored in its string form.
                        videoFrame.PictType = mFrame.PictType.ToString();
                        videoFrame.FrameTimeStamp = mCurrentTimestamp;
                        lock (mVideoFrameQueue)
                        {
                            mVideoFrameQueue.Enqueue(videoFrame);
                        }
                    }
                }
            }

            frameDecoded = true;
        }
        
        #region Bitmap extraction routines

        /// <summary>
        /// Copies a given frame bitmap data to an IO buffer
        /// </summary>
       
        unsafe bool getFrameData(AvDnFrame frame, int width, int height, Bitmap frmBmp)
        {
            // Reads plane 0 as rows of width*3 bytes with no line padding and writes each pixel
            // into a temporary native buffer with its first and third bytes swapped; res reports
            // whether the copy ran without an exception.
            bool res = false;
            int i, j;
            byte* pFrm, pFrmBmpData;

            int bpp = width * 3;
            int bufferSize = bpp * height;
            IntPtr pIO = Marshal.AllocHGlobal(bufferSize);

            try
            {
                pFrm = (byte*)frame.GetData0();
                pFrmBmpData = (byte*)pIO;

                // Example: in a width-4 frame, pixel 2 of row 1 starts at byte 1*12 + 6 = 18.
                for (i = 0; i < height; i++)
                {
                    for (j = 0; j < bpp; j += 3)
                    {
                        *pFrmBmpData++ = *(pFrm + (long)i * bpp + j + 2); //blue
                        *pFrmBmpData++ = *(pFrm + (long)i * bpp + j + 1); //green
                        *pFrmBmpData++ = *(pFrm + (long)i * bpp + j); //red
                    }
                }
                
                res = true;
            }
            catch (Exception e)
            {
                CommonLib.logError(MODULE_NAME, "getFrameData", e); 
            }

            Marshal.FreeHGlobal(pIO);
            return res;
        }
        #endregion

        /// <summary>
        /// Sets the video stream index for a given file/stream object. Since, 
        /// 1) There's NO WAY to find the number of streams information in stream object 
        /// 2) Create new Format context for specific stream type (audio or video) --or--
        /// 3) Use a class to store all streams (video audio etc.) in each index example, say index 0 is video, 1 is audio and so on.
        /// 4) Other option would be to violate "info hiding", create a openStreamIelse if.
        /// </summary>

        void setStreamIdx()
        {
            // The first stream whose codec type is video wins; -1 left means none, and the
            // exception is caught by loadFile.
            mVideoStreamIdx = -1;
            int nbStreams = mFormatCtx.getNbStreams();
            for (i = 0; i < nbStreams; i++)
            {
                int codecType = mFormatCtx.GetCodecTypeForStream(i);
                if (codecType == Av.CODEC_TYPE_VIDEO)
                {
                    mVideoStreamIdx = i;
                    break;
                }
            }

            if (mVideoStreamIdx == -1)
            {
                throw new Exception("couldn't find video stream");
            }
        }

        /// <summary>
        /// Initializes frame related information for a given file/stream
        /// </summary>

        private void setFrameInfo(int ctrlW, int ctrlH)
        {
            // One packet object is reused for every read.
            mPacket = new AvDnPacket();
            // Zeroing first makes the allocation below happen each time; the previous buffer was
            // freed by resetBuffers during stopDecoding.
            mVideoFrameBuffer = new IntPtr(0);

            mFrame = new AvDnFrame();
            mFrameRGB = new AvDnFrame();

            // Size and pixel format come from the opened codec context, so every bitmap here
            // matches the stream.
            mFrameWidth = mCodecCtx.Width;
            mFrameHeight = mCodecCtx.Height;
            mFramePixFmt = -1;
            mFramePixFmt = mCodecCtx.PixFmt;

            // The codec's GOP size serves getStartSecond until a size is measured.
            mCodecCtxGOPSize = mCodecCtx.GopSize;
            mGOPSize = mCodecCtxGOPSize;

            // Determine required buffer size and allocate buffer
            mNumBytes = AvDnUtils.PictureGetSize(Av.PIX_FMT_BGR24, mFrameWidth, mFrameHeight);
            if (mVideoFrameBuffer.Equals(IntPtr.Zero))
            {
                mVideoFrameBuffer = Marshal.AllocHGlobal(mNumBytes);
            }

            // Assign appropriate parts of mFrameBuffer to image planes in mFrameRGB
            // Note that mFrameRGB.Data and mFrameRGB.Linesize are set in AvDnFrm::FillPicStruct
            mFrameRGB.FillPicStruct(mVideoFrameBuffer, Av.PIX_FMT_BGR24, mFrameWidth, mFrameHeight);
            
            // Frame-size bitmap for the direct path, control-size bitmap for the resizing path,
            // and a control-size live hand-off slot.
            mVideoFrameSizeBitmap = new Bitmap(mFrameWidth, mFrameHeight, PixelFormat.Format24bppRgb);
            mParentCtrlSizeBitmap = new Bitmap(ctrlW, ctrlH, PixelFormat.Format24bppRgb);

            mDisplayFrameBitmap = new Bitmap(ctrlW, ctrlH, PixelFormat.Format24bppRgb);
            // Resizing starts off for each new input; a caller turns it on with ResizeImage.
            mDoResizing = false;
            mIsDisplayFrameAvailable = false;
        }

        /// <summary>
        /// Function used to seek a given frame and start decoding.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>

        bool seekToFrame(Object info)
        {
            // Takes Object so it fits a parameterized thread start; anything but a SeekInfo
            // returns false.
            bool seekRes = false;
            SeekInfo seekInfo = info as SeekInfo;
            
            if (seekInfo == null)
            {
                return false;
            }
            
            // Serialized on this, the same object used by the pause checks and the speed setting.
            lock (this)
            {
                try
                {
                    // A negative result leaves the decoder and queue untouched.
                    if (mFormatCtx.SeekFrame(seekInfo.seek_pos, seekInfo.seek_flag, mVideoStreamIdx) < 0)
                    {
                        Debug.WriteLine("Could not seek properly");
                        return false;
                    }

                    //avcodec_flush_buffer
                    mCodecCtx.FlushBuffers();
                    
                    //maintain sync between image display and current frame being decoded.
                    if (mVideoFrameQueue != null)
                    {
                        // Clear drops the queued frames without disposing their bitmaps, unlike
                        // clearVideoQueue, so no frame from before the seek is shown afterwards.
                        mVideoFrameQueue.Clear();
                    }

                    seekRes = true;
                }
                catch (NullReferenceException e)
                {
                    CommonLib.logError(MODULE_NAME, "seekToFrame", e);   
                }
                catch (AccessViolationException e)
                {
                    CommonLib.logError(MODULE_NAME, "seekToFrame", e);
                }
            }

            return seekRes;
        }

        /// <summary>
        /// Returns true if a given thread is alive (not terminated). Used for synchronization.
        /// </summary>
        /// <param name="t"></param>
        /// <returns></returns>
        
        bool isThreadRunning(Thread t)
        {
            // Null counts as not running.
            bool result = false;
            if (t != null)
            {
                // A thread that is unstarted, stopped or being aborted counts as not running.
                if ((t.ThreadState & (System.Threading.ThreadState.Unstarted |
                                     System.Threading.ThreadState.Stopped |
                                     System.Threading.ThreadState.AbortRequested |
                                     System.Threading.ThreadState.Aborted)) == 0)
                {
                    result = true;
                }
            }
            return result;
        }

        bool hasThreadStarted(Thread t)
        {
            // Polls mDecodeThread under mLocker; Monitor.Wait releases the lock, so the new
            // thread's PulseAll can end a wait early.
            bool hasStarted = false;
            int totalChecks;

            lock (mLocker)
            {
                totalChecks = 0;
                while (isThreadRunning(mDecodeThread).Equals(false) && totalChecks < DECODE_THREAD_START_POLLING_CTR)
                {
                    totalChecks++;
                    Monitor.Wait(mLocker, DECODE_THREAD_START_WAIT_TIMEOUT);
                }

                // Example: running after the 3rd wait gives totalChecks 3 and true; still not
                // running after 20 waits gives 20 and false.
                if (totalChecks < DECODE_THREAD_START_POLLING_CTR)
                {
                    hasStarted = true;
                }
            }

            return hasStarted;
        }
        
        void CheckAbort()
        {
            // Raises ThreadAbortException in the calling thread when an abort was requested.
            if (mAbortDecodeThread)
            {
                Thread.CurrentThread.Abort();
            }
        }

       
        bool isFrameNumValid(int frameNum)
        {
            // Both 0 and mFileTotalFrames are accepted.
            if (frameNum < 0 || frameNum > mFileTotalFrames)
                return false;
            return true;
        }

        /// <summary>
        /// Clears the frame queue
        /// </summary>
        
        void clearVideoQueue()
        {
            // Disposes each bitmap as it is removed; runs without the queue lock.
            while (mVideoFrameQueue.Count > 0)
            {
                VideoFrame frame = mVideoFrameQueue.Dequeue();
                frame.FrameBmp.Dispose();
            }
        }

        /// <summary>
        /// Stores the current GOP size.
        /// </summary>
        /// <param name="startSecond"></param>
        /// <returns></returns>

        int getStartSecond(int startSecond)
        {
            // A measured GOP size is preferred to the codec's.
            if (GOPSizeComputed == true)
            {
                mGOPSize = mComputedGOPSize;
            }
            else
            {
                mGOPSize = mCodecCtxGOPSize;
            }

            // Example: GOP 30 at 30 fps gives 1 s, so a start of 10 becomes 10 - 2 = 8; GOP 12 at
            // 25 fps gives 0.48, rounded to 0 and raised to 1.
            int secs = Convert.ToInt32(Math.Round(mGOPSize/mFileFrameRate));
            secs = (secs > 0) ? secs : 1;

            //Update starting position to be one GOP earlier than the specified start
            startSecond -= (secs + 1);
            // Kept at zero or above, e.g. a start of 1 becomes 0.
            startSecond = (startSecond > 0) ? startSecond : 0;
            return startSecond;
        }

        #region Display Section

        /// <summary>
        /// Allocate all the required display elements on the parent control.
        /// </summary>
        
        void initDisplayElements()
        {
            // Created once, tied to this control's handle at the time of init.
            mGPlaybackGraphics = this.CreateGraphics();

            mOverlayFont = new Font("Arial", 10);
            mOverlayBrush = new SolidBrush(Color.White);
            mOverlayBrushBlack = new SolidBrush(Color.Black);
            mOverlayBrushRed = new SolidBrush(Color.Red);
            mOverlayPoint = new Point(10, 50);
            mOverlayPointFPS = new Point(10, 60);
            mOverlayPoint1 = new Point(10, 80);

            mImageCoord = new Point(0, 35);

            mRectPen = new Pen(Color.White);
            // White box at (10, 80), 160 by 20, filled while display is off.
            mDrawRect = new RectangleF(
                mOverlayPoint1.X,
                mOverlayPoint1.Y,
                160,
                20);

            // Selecting the first item, 1X, fires the speed handler and sets mPlaybackSpeed to 33
            // ms.
            cmbPlaySpeed.SelectedIndex = 0;
        }

        /// <summary>
        /// Explicitly start display thread
        /// </summary>
        
        void startDisplayThread()
        {
            // No display thread when video is hidden.
            if (bDisplayVideo)
            {
                // Foreground thread, ended by the Abort in stopDecoding.
                mDisplayThread = new Thread(display);
                mIsDisplayThreadSleeping = false;
                // A new display run starts unpaused.
                mIsPaused = false;
                mDisplayThread.Start();
            }
        }

        /// <summary>
        /// Display function that calls the display call back
        /// </summary>
        
        void display()
        {
            Debug.WriteLine("Starting display thread");
            try
            {

                // Loops until aborted or until an ArgumentOutOfRange or NullReference exception
                // leaves the loop.
                while (true)
                {
                    if (mIsDisplayThreadSleeping == false)
                    {
                        // A ThreadAbortException caught here is raised again by the runtime at the
                        // end of the catch and reaches the outer handler; an interrupt only skips
                        // to the pause check.
                        try
                        {
                            // For live video this blocks until a frame arrives.
                            _display();
                            //Control will come here after _display has completed. Less expensive to put sleep in 
                            if (mIsLiveVideo == false)
                            {
                                // File pacing: mPlaybackSpeed ms between frames; live video is
                                // paced by frame arrival.
                                Thread.Sleep(mPlaybackSpeed);
                            }
                        }
                        catch (ThreadInterruptedException)
                        {
                        }
                        catch (ThreadAbortException)
                        {
                        }
                    }
                    else
                    {
                        lock (this)
                        {
                            Monitor.Pulse(this);
                        }

                        try
                        {
                            // Parked until pauseDecoding interrupts it on resume.
                            Thread.Sleep(Timeout.Infinite);
                        }
                        catch (ThreadInterruptedException)
                        {
                            mIsDisplayThreadSleeping = false;
                        }
                    }

                    lock (this)
                    {
                        // As in the decode loop, a pause takes effect on the next pass.
                        if (mIsPaused == true)
                        {
                            mIsDisplayThreadSleeping = true;
                        }
                    }
                }
            }
            catch (ThreadAbortException te)
            {
                Debug.WriteLine("Display Thread aborted " + te.Message);
            }
            catch (ArgumentOutOfRangeException ae1)
            {
                Debug.WriteLine("Display Thread " + ae1.Message);
            }
            catch (NullReferenceException ne)
            {
                Debug.WriteLine("Display Thread " + ne.Message);
            }
        }

        void _display()
        {
            // Same entry point btnStep_Click uses to draw a stepped frame.
            displayCallbackFn();
        }

        /// <summary>
        /// Invokes the display callback functions - displays the current video frame
        /// </summary>
        
        void displayCallbackFn()
        {
            // While display is off, no frame is taken from the queue; the white box is filled
            // instead.
            if (mIsDisplayEnabled)
            {
                
                VideoFrame currFrame;
                Bitmap currBmp;

                if (mIsLiveVideo)
                {
                    lock (mLocker)
                    {
                        // Waits without a timeout for addBitmapToQueue; an Interrupt from
                        // pauseDecoding ends the wait with ThreadInterruptedException, handled in
                        // display.
                        while (!mIsDisplayFrameAvailable)
                            Monitor.Wait(mLocker);

                        showImage(mDisplayFrameBitmap);
                        mIsDisplayFrameAvailable = false;
                        // Disposed after drawing; addBitmapToQueue disposes it again before
                        // replacing it, which Dispose tolerates.
                        mDisplayFrameBitmap.Dispose();
                    }
                }
                else
                {
                    currFrame = null;
                    // Only the dequeue holds the queue lock; drawing happens outside it.
                    lock (mVideoFrameQueue)
                    {
                        if (mVideoFrameQueue.Count > 0)
                        {
                            currFrame = mVideoFrameQueue.Dequeue();
                        }
                    }
                    if (currFrame != null)
                    {
                        currBmp = currFrame.FrameBmp;
                        showImage(currBmp);
                        // The display owns the dequeued bitmap and frees it here.
                        currBmp.Dispose();
                        
                        // A parked decoder is woken once fewer than two frames remain, so the
                        // queue refills.
                        if (mVideoFrameQueue.Count < 2 && mIsDecodeThreadSleeping)
                        {
                            mDecodeThread.Interrupt();
                        }
                    }
                }
            }
            else 
            {
                mGPlaybackGraphics.FillRectangle(mOverlayBrush, mDrawRect);
            }
        }

        #region Frame-Bitmap routines

        unsafe bool getFrameBytes(AvDnFrame frame, int width, int height, out Byte[] frmArr)
        {
            // Copies plane 0, read as rows of width*3 bytes, into a new managed array in the same
            // byte order via a temporary native buffer; frmArr is allocated even when the copy
            // fails.
            bool res = false;
            int i, j;
            byte* pFrm, pFrmBmpData;

            int bpp = width * 3;
            int bufferSize = bpp * height;

            frmArr = new Byte[bufferSize];

            IntPtr pIO = Marshal.AllocHGlobal(bufferSize);

            try
            {
                pFrm = (byte*)frame.GetData0();
                pFrmBmpData = (byte*)pIO;

                for (i = 0; i < height; i++)
                {
                    for (j = 0; j < bpp; j += 3)
                    {
                        *pFrmBmpData++ = *(pFrm + (long)i * bpp + j); //blue
                        *pFrmBmpData++ = *(pFrm + (long)i * bpp + j + 1); //green
                        *pFrmBmpData++ = *(pFrm + (long)i * bpp + j + 2); //red
                    }
                }
                Marshal.Copy(pIO, frmArr, 0, bufferSize);
                res = true;
            }
            catch (Exception e)
            {
                Debug.WriteLine(e.Message);
            }

            Marshal.FreeHGlobal(pIO);
            return res;
        }

        Bitmap copyDataToBitmap(Byte[] data, int width, int height)
        {
            // data is written from Scan0 in one block, so it must follow the bitmap's 32-bit row
            // layout and be no longer than stride times height.
            Bitmap bmp = new Bitmap(width, height, PixelFormat.Format32bppRgb);
            BitmapData bmpData = bmp.LockBits(new Rectangle(0, 0, bmp.Width, bmp.Height),
                ImageLockMode.WriteOnly, bmp.PixelFormat);
            Marshal.Copy(data, 0, bmpData.Scan0, data.Length);
            bmp.UnlockBits(bmpData);

            return bmp;
        }
        #endregion

        /// <summary>
        /// Performs the actual display of an image onto the GUI
        /// </summary>
        /// <param name="frmImg"></param>
        
        void showImage(Image frmImg)
        {
            #region Calculate coordinates

            // The whole source image is stretched over the whole control, so the aspect ratio
            // follows the control size.
            Rectangle srcRect = new Rectangle(0, 0, 0, 0);
            Rectangle dstRect = new Rectangle(0, 0, 0, 0);

            //Display at the origin of the source frame bitmap
            srcRect.X = 0;
            srcRect.Y = 0;

            //Obtain source width / height from bitmap obtained.
            srcRect.Width = frmImg.Width;
            srcRect.Height = frmImg.Height;

            //Start display at origin of destination component.
            dstRect.X = 0;
            dstRect.Y = 0;

            //Determine destination width / height from the parent component width / height.
            dstRect.Width = this.Width; 
            dstRect.Height = this.Height;

            #endregion

            mGPlaybackGraphics.DrawImage(frmImg, dstRect, srcRect, GraphicsUnit.Pixel);

            //Draw boxes and strings
            if (mIsLiveVideo)
            {
            }
            else
            {
                // The file overlay shows mDecodedFrameCtr, the decode count, which can be ahead of
                // the frame drawn.
                mGPlaybackGraphics.DrawString("Frame " + mDecodedFrameCtr, mOverlayFont, mOverlayBrushBlack, mOverlayPoint);
            }
        }
        #endregion

        public bool Initialized
        {
            get { return mIsInitialized; }
        }

        public int TotalFrames
        {
            get { return mFileTotalFrames; }
        }

        /// <summary>
        /// Writable so a caller can set the rate getStartSecond divides by.
        /// </summary>
        public double FileFrameRate
        {
            get { return mFileFrameRate; }
            set { mFileFrameRate = value; }
        }

        public double TotalSeconds
        {
            get { return mTotalSeconds; }
            set { mTotalSeconds = value; }
        }

        /// <summary>
        /// Set by doPacketDecode's finally; writing it from outside also changes what startDecoding
        /// waits on.
        /// </summary>
        public bool DecodingDone
        {
            get
            {
                return mIsDecodingDone;
            }
            set
            {
                mIsDecodingDone = value;
            }
        }

        /// <summary>
        /// Reads Count without the queue lock.
        /// </summary>
        public int QueueSize { get { return mVideoFrameQueue.Count; } }

        public int DecodedFrameCtr { get { return mDecodedFrameCtr; } }

        public eDECODER_ERROR_FLAGS DecoderErrFlag { get { return mDecoderErrFlag; } }

        /// <summary>
        /// Written without mLocker; decode reads it under mLocker through isResizingNeeded.
        /// </summary>
        public bool ResizeImage
        {
            get
            {
                return mDoResizing;
            }
            set
            {
                mDoResizing = value;
            }
        }

        public bool GOPSizeComputed
        {
            get
            {
                return mIsGOPSizeComputed;
            }
            set
            {
                mIsGOPSizeComputed = value;
                // Setting false zeroes the measured count so ignoreFrame measures again;
                // mFirstKeyFrameDecoded is not reset, so counting resumes at once if a key frame
                // was already seen.
                if (mIsGOPSizeComputed.Equals(false))
                {
                    mComputedGOPSize = 0;
                }
            }
        }

        /// <summary>
        /// Opens a (local) file choose dialog for the user to pick a file on the local filesystem for decoding.
        /// </summary>
        
        private void btnOpen_Click(object sender, EventArgs e)
        {
            // Lazy init with the stored registry path.
            if (mIsInitialized == false)
            {
                init(true, mAppRegPath);
            }

            OpenFileDialog fileDialog = new OpenFileDialog();
            fileDialog.Title = "Choose mpeg4 file";
            fileDialog.InitialDirectory = @"C:\Documents and Settings\videouser\Desktop\Resources\Samples\ACC-MPEG4\Clips\";
            fileDialog.Filter = "MP4 files (*.mp4)|*.mp4";
            fileDialog.FilterIndex = 1;
            fileDialog.Multiselect = false;

            // Load, seek from 0 to the stream Duration, then start drawing; Duration is in
            // time-base units but is compared as seconds, so with a 1/90000 time base the end lies
            // far past the clip and the whole file plays.
            if (fileDialog.ShowDialog() == DialogResult.OK)
            {
                txtBoxLiveURL.Text = "";
                loadFile(fileDialog.FileName, this.Width, this.Height);
                startDecoding(0, Convert.ToInt32(mVideoStream.Duration), true);
                startDisplayThread();
            }
        }
        
        /// <summary>
        /// Sets up the URL (IP, port and stream name) for the decoding process
        /// </summary>

        private void btnPlay_Click(object sender, EventArgs e)
        {
            if (mIsInitialized == false)
            {
                init(true, mAppRegPath);
            }

            // Loads the URL box text, starts live decoding without a seek, then the display
            // thread.
            loadFile(txtBoxLiveURL.Text, this.Width, this.Height);
            startDecoding(txtBoxLiveURL.Text);
            startDisplayThread();
        }
         
        /// <summary>
        /// Pauses the decoding process. For the decoder thread, it calls the Interrupt() function
        /// instead of Abort()
        /// </summary>
        
        private void btnPause_Click(object sender, EventArgs e)
        {
            pauseDecoding();
        }

        /// <summary>
        /// Calls the stop decoding routine
        /// </summary>
        
        private void btnStop_Click(object sender, EventArgs e)
        {
            stopDecoding();
        }

        /// <summary>
        /// This event is only fired when decoded frame is required for examination and other purposes.
        /// </summary>
        /// 
        private void btnStep_Click(object sender, EventArgs e)
        {
            // Only while paused; runs on the UI thread with the same packet and context as the
            // parked decode thread.
            if (mIsPaused == true)
            {
                while (mFormatCtx.ReadFrame(mPacket) >= 0)
                {
                    // Reads packets until one yields a queued frame, then draws through _display;
                    // for files that shows the oldest queued frame, which need not be this one.
                    if (decode().Equals(true))
                    {
                        CommonLib.logDebugInfo(LOG_DEBUG_INFO, MODULE_NAME, "MPEG4Ctrl", "",
                            "Packet DTS: " + mPacket.PtsVal);
                        _display();
                        mPacket.Free();
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Sets playback speed based on the current selection in the combo box.
        /// </summary>

        private void cmbPlaySpeed_SelectedIndexChanged(object sender, EventArgs e)
        {
            string speed = cmbPlaySpeed.SelectedItem.ToString();
            float speedFactor = 1;
            // The factor multiplies the 33 ms sleep. Convert.ToInt32 rounds half to even, so 2X
            // gives 16.5 → 16, 3X gives 10.89 → 11 and 1/4X gives 132.
            switch (speed.Trim().ToUpper())
            {
                case "1/2X":
                    speedFactor = 2;
                    break;
                case "1/3X":
                    speedFactor = 3;
                    break;
                case "1/4X":
                    speedFactor = 4;
                    break;
                case "1X":
                    speedFactor = 1;
                    break;
                case "2X":
                    speedFactor = (float)0.5;
                    break;
                case "3X":
                    speedFactor = (float)0.33;
                    break;
                case "4X":
                    speedFactor = (float)0.25;
                    break;
                // Unknown text keeps factor 1.
                default:
                    break; ;
            }


            lock (this)
            {
                mPlaybackSpeed = Convert.ToInt32(speedFactor * DEFAULT_PLAYBACK_SPEED);
            }
        }

        /// <summary>
        /// FPS timer's event
        /// </summary>
        
        private void mFPSTimer_Elapsed(Object sender, ElapsedEventArgs e)
        {
            lock (this)
            {
                // Runs on a timer thread. Example: 90 frames counted 3 s after mDtStartDecode give
                // 30.
                TimeSpan ts = DateTime.Now - mDtStartDecode;
                mClientFPS = Convert.ToInt32((1 / ts.TotalSeconds) * mDecodedFrameCtr);
            }
        }

        /// <summary>
        /// Toggles the display event
        /// </summary>
        
        private void btnDisplay_Click(object sender, EventArgs e)
        {
            // The label shows the state being switched to: D-OFF while turning display off.
            if (mIsDisplayEnabled)
            {
                btnDisplay.Text = "D-OFF";
            }
            else
            {
                btnDisplay.Text = "D-ON";
            }
            mIsDisplayEnabled = !mIsDisplayEnabled;
        }

        /// <summary>
        /// Reads library log level from apps config file
        /// </summary>
        
        public static void setLogDebugInfo()
        {
            try
            {
                // The flag is set before reading, so a failed read is not retried.
                if (isLogInfoSet.Equals(true)) return;
                isLogInfoSet = true;
                NameValueCollection appSettings =
                        ConfigurationManager.AppSettings;
                for (int i = 0; i < appSettings.Count; i++)
                {
                    string key = appSettings.Keys[i].Trim();
                    // Key and value are compared ignoring case; only "true" enables logging, and
                    // nothing here turns it off.
                    if (string.Compare(key, "logDebugInfo", true) == 0)
                    {
                        string val = appSettings.Get(key).Trim();
                        if (string.Compare(val, "true", true) == 0)
                        {
                            LOG_DEBUG_INFO = true;
                        }
                        break;
                    }
                }
            }
            catch (NullReferenceException ne)
            {
                CommonLib.logError(MODULE_NAME, "SetLogDebugInfo", ne);
            }
            catch (ArgumentException ae)
            {
                CommonLib.logError(MODULE_NAME, "SetLogDebugInfo", ae);
            }
            catch (Exception e)
            {
                CommonLib.logError(MODULE_NAME, "SetLogDebugInfo", e);
            }
        }

        /// <summary>
        /// RtlMoveMemory copies size bytes from src to dest and allows the ranges to overlap.
        /// </summary>
        [DllImport("Kernel32.dll", EntryPoint = "RtlMoveMemory")]
        private static extern void MoveMemory(IntPtr dest, IntPtr src, int size);

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here; decoder threads and native objects are
            // released through finish or stopDecoding.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Designer layout of the buttons, speed list and URL box; the speed items are the strings
        /// matched in cmbPlaySpeed_SelectedIndexChanged.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnOpen = new System.Windows.Forms.Button();
            this.btnPlay = new System.Windows.Forms.Button();
            this.btnPause = new System.Windows.Forms.Button();
            this.btnStop = new System.Windows.Forms.Button();
            this.btnStep = new System.Windows.Forms.Button();
            this.cmbPlaySpeed = new System.Windows.Forms.ComboBox();
            this.txtBoxLiveURL = new System.Windows.Forms.TextBox();
            this.lblLiveURL = new System.Windows.Forms.Label();
            this.btnDisplay = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // btnOpen
            // 
            this.btnOpen.Location = new System.Drawing.Point(3, 23);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(41, 21);
            this.btnOpen.TabIndex = 0;
            this.btnOpen.Text = "Open";
            this.btnOpen.UseVisualStyleBackColor = true;
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // btnPlay
            // 
            this.btnPlay.Location = new System.Drawing.Point(261, 2);
            this.btnPlay.Name = "btnPlay";
            this.btnPlay.Size = new System.Drawing.Size(35, 23);
            this.btnPlay.TabIndex = 1;
            this.btnPlay.Text = "Play";
            this.btnPlay.UseVisualStyleBackColor = true;
            this.btnPlay.Click += new System.EventHandler(this.btnPlay_Click);
            // 
            // btnPause
            // 
            this.btnPause.Location = new System.Drawing.Point(97, 29);
            this.btnPause.Name = "btnPause";
            this.btnPause.Size = new System.Drawing.Size(37, 23);
            this.btnPause.TabIndex = 2;
            this.btnPause.Text = "| |";
            this.btnPause.UseVisualStyleBackColor = true;
            this.btnPause.Click += new System.EventHandler(this.btnPause_Click);
            // 
            // btnStop
            // 
            this.btnStop.Location = new System.Drawing.Point(293, 3);
            this.btnStop.Name = "btnStop";
            this.btnStop.Size = new System.Drawing.Size(28, 23);
            this.btnStop.TabIndex = 3;
            this.btnStop.Text = "Stop";
            this.btnStop.UseVisualStyleBackColor = true;
            this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
            // 
            // btnStep
            // 
            this.btnStep.Location = new System.Drawing.Point(137, 29);
            this.btnStep.Name = "btnStep";
            this.btnStep.Size = new System.Drawing.Size(37, 23);
            this.btnStep.TabIndex = 4;
            this.btnStep.Text = "Step";
            this.btnStep.UseVisualStyleBackColor = true;
            this.btnStep.Click += new System.EventHandler(this.btnStep_Click);
            // 
            // cmbPlaySpeed
            // 
            this.cmbPlaySpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbPlaySpeed.FormattingEnabled = true;
            this.cmbPlaySpeed.Items.AddRange(new object[] {
            "1X",
            "2X",
            "3X",
            "4X",
            "1/2X",
            "1/3X",
            "1/4X"});
            this.cmbPlaySpeed.Location = new System.Drawing.Point(50, 31);
            this.cmbPlaySpeed.Name = "cmbPlaySpeed";
            this.cmbPlaySpeed.Size = new System.Drawing.Size(41, 21);
            this.cmbPlaySpeed.TabIndex = 5;
            this.cmbPlaySpeed.SelectedIndexChanged += new System.EventHandler(this.cmbPlaySpeed_SelectedIndexChanged);
            // 
            // txtBoxLiveURL
            // 
            this.txtBoxLiveURL.Location = new System.Drawing.Point(64, 3);
            this.txtBoxLiveURL.Name = "txtBoxLiveURL";
            this.txtBoxLiveURL.Size = new System.Drawing.Size(197, 20);
            this.txtBoxLiveURL.TabIndex = 6;
            this.txtBoxLiveURL.Text = "rtsp://192.168.6.99:5557/camera3.sdp";
            // 
            // lblLiveURL
            // 
            this.lblLiveURL.AutoSize = true;
            this.lblLiveURL.Location = new System.Drawing.Point(3, 7);
            this.lblLiveURL.Name = "lblLiveURL";
            this.lblLiveURL.Size = new System.Drawing.Size(55, 13);
            this.lblLiveURL.TabIndex = 7;
            this.lblLiveURL.Text = "Live URL:";
            // 
            // btnDisplay
            // 
            this.btnDisplay.Location = new System.Drawing.Point(175, 29);
            this.btnDisplay.Name = "btnDisplay";
            this.btnDisplay.Size = new System.Drawing.Size(50, 23);
            this.btnDisplay.TabIndex = 9;
            this.btnDisplay.Text = "D-ON";
            this.btnDisplay.UseVisualStyleBackColor = true;
            this.btnDisplay.Click += new System.EventHandler(this.btnDisplay_Click);
            // 
            // VEMpeg4DecoderCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ButtonShadow;
            this.Controls.Add(this.btnDisplay);
            this.Controls.Add(this.lblLiveURL);
            this.Controls.Add(this.txtBoxLiveURL);
            this.Controls.Add(this.cmbPlaySpeed);
            this.Controls.Add(this.btnStep);
            this.Controls.Add(this.btnStop);
            this.Controls.Add(this.btnPause);
            this.Controls.Add(this.btnPlay);
            this.Controls.Add(this.btnOpen);
            this.Name = "VEMpeg4DecoderCtrl";
            this.Size = new System.Drawing.Size(320, 261);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
