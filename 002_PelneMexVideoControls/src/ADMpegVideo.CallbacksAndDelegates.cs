/*
 * Handles a video control's live-stream and recorded-playback callbacks, passing work from
 * background threads to the UI thread before it touches control state. When the decoder stops, the
 * handler waits, switches to the UI thread, and then either restarts live video for the current
 * RTSP URL or shows a ready status. Two timers poll the decoder: one drives a stream-load state
 * machine under mOLiveDisplaySync, and one watches the decoded-frame count to restart stalled live
 * video. Downloaded recording files become playlist tracks, and the first one starts playback.
 * Digital PTZ presets are stored with the control size they were saved at, so they can be rescaled
 * when reapplied.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.IO;
using System.Diagnostics;
using System.Timers;
using com.mivibex.TXVZCommunication;
using JaldeVan;

using com.mivibex.Download;
using Mivibex.VxPlayListLib;


namespace PelneMex.VideoControls
{
    public partial class ADMpegVideo : UserControl
    {
        /// <summary>
        /// Called when decoder has stopped due to user stop request or error condition.
        /// If earlier video was a live one, video is restarted
        /// </summary>
        /// <param name="showStatusMsg">If false, status msg is not displayed</param>
        private void decoderStopped(object showStatusMsg)
        {
            try
            {
                if (this != null)
                {
                    if (this.InvokeRequired.Equals(true))
                    {
                        // The wait runs before the dispose check, so a dispose that starts during
                        // the sleep is still seen and the UI-thread call is skipped.
                        Thread.Sleep(LIVE_VIDEO_DECODING_THREAD_TIMEOUT);
                        if (mIsDisposing)
                        {
                            CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "decoderStopped", "During Dispose - decoderStopped called on thread " + Thread.CurrentThread.ManagedThreadId.ToString());
                            // While disposing, only the stop-thread reference is cleared; no
                            // restart is attempted, because Invoke on a control being torn down
                            // can fail.
                            this.mTStopLiveDecodingThread = null;
                        }
                        else
                        {
                            try
                            {
                                GenericCallback decStopped = new GenericCallback(_decoderStopped);
                                // Invoke blocks this worker until _decoderStopped finishes on the
                                // UI thread.
                                this.Invoke(decStopped, new object[] { showStatusMsg });
                            }
                            catch (System.InvalidOperationException iEx)
                            {
                                CommonLib.logError(MODULE_NAME, "decoderStopped", iEx);
                            }
                        }
                    }
                    else
                    {
                        _decoderStopped(showStatusMsg);
                    }
                }
            }
            catch (System.ObjectDisposedException oEx)
            {
                CommonLib.logError(MODULE_NAME, "decoderStopped", oEx);
            }
        }

        /// <summary>
        /// Runs on the UI thread. The flags are reset first so that the playLiveVideo call below is
        /// allowed to start a new stream.
        /// </summary>
        private void _decoderStopped(object showStatusMsg)
        {
            try
            {
                mAllowLiveStreaming = true;
                mStopDecoderThreadEnabled = false;
                this.mTStopLiveDecodingThread = null;
                if (String.IsNullOrEmpty(mCurrRTSPUrl).Equals(false))
                {
                    authenticateRTSP(mCurrRTSPUrl);
                    CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "stopLiveVideo", "Calling playLiveVideo from _decoderStopped");
                    playLiveVideo(mCurrRTSPUrl);
                }
                else
                {
                    // showStatusMsg must be a boxed bool; any other value throws on the cast, and
                    // the general catch below logs it.
                    showStatus("Ready", (bool)showStatusMsg);
                }
            }
            catch (Exception ex)
            {
                CommonLib.logError(MODULE_NAME, "_decoderStopped", ex);
            }
        }

        /// <summary>
        /// Looks up this camera's normal fetch rate in the NVR's camera list and pushes it back to
        /// the camera as its frame rate. If the list cannot be fetched, camlist stays null and
        /// nothing is sent. A list without a matching CamIndex also sends nothing.
        /// </summary>
        private void setFrameRate()
        {
            try
            {
                TXVZCameraList camlist = null;
                try
                {
                    camlist = new TXVZCameraList(NvrIP, UserName, Password, false, 6000);
                }
                catch (Exception ex)
                {
                    CommonLib.logError(MODULE_NAME, "getCamInfo", "Unable to get camera list from NVR, " + NvrIP + ex.ToString());
                }
                if (camlist != null)
                {
                    foreach (TXVZCamera cam in camlist)
                    {

                        if (cam.camIndex.Equals(this.CamIndex))
                        {
                            this.mObjCgiCtrl = new VZCGIControl(NvrIP);
                            mObjCgiCtrl.USERNAME = this.UserName;
                            mObjCgiCtrl.PASSWORD = this.Password;
                            this.mObjCgiCtrl.setFrameRate(0, (short)this.CamIndex, (short)cam.fpsFetchNormal, 0, 0);
                            // Only the first camera with a matching index is used.
                            break;
                        }
                    }
                }
            }
            catch (System.Net.WebException webEx)
            {
                CommonLib.logError(MODULE_NAME, "setFrameRate", webEx);
            }
            catch (Exception ex)
            {
                CommonLib.logError(MODULE_NAME, "setFrameRate", ex);
            }
        }

        /// <summary>
        /// Called on each tick while a live stream is loading. There are three states: loading has
        /// finished (either way), the decoder has parsed the stream but loading has not finished,
        /// or nothing is parsed yet.
        /// </summary>
        private void mRTSPStreamLoadTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            lock (this.mOLiveDisplaySync)
            {
                if (this.mIsLiveStreamLoaded != eSTREAM_LOAD_STATUS.STREAM_NOT_LOADED)
                {
                    // The UDP interrupt is switched off once loading has finished, whatever the
                    // result.
                    if (this.mUDPInterruptCBSet)
                    {
                        this.mUDPInterruptCBSet = false;
                        this.veMpeg4DecoderCtrl1.setUDPInterruptState(0);
                    }
                    // This stops the stream even after a successful load if more than 20 checks
                    // were counted, so a stream that needed 21 or more ticks is torn down.
                    if ((this.mVideoStopped) || (this.mNumStreamLoadChecks > 20) || (this.mIsLiveStreamLoaded.Equals(eSTREAM_LOAD_STATUS.STREAM_LOAD_FAILED)))
                    {
                        this.stopLiveVideo(true, false);
                    }
                    this.mNumStreamLoadChecks = 0;
                    // All counters are reset and the timer is disabled, so this branch runs once
                    // per load attempt.
                    this.mRTSPStreamLoadTimer.Enabled = false;
                    this.mNumChecksStreamLoadLock = 0;
                }
                else if (this.mDecoderFileParsed)
                {
                    if ((this.mVideoStopped) || (this.mNumStreamLoadChecks > 20))
                    {
                        // After 21 parsed-but-unloaded ticks, or once the video is stopped, the
                        // decoder's UDP interrupt is turned on; the flag ensures it is set only
                        // once.
                        if (!this.mUDPInterruptCBSet)
                        {
                            this.mUDPInterruptCBSet = true;
                            this.veMpeg4DecoderCtrl1.setUDPInterruptState(1);
                        }
                    }
                    this.mNumStreamLoadChecks++;
                    // The lock counter counts only consecutive ticks with nothing parsed, so it is
                    // reset whenever parsing has happened.
                    this.mNumChecksStreamLoadLock = 0;
                }
                else
                {
                    this.mNumChecksStreamLoadLock++;
                    // The counter is never reset in this branch, so once the limit is exceeded
                    // setFrameRate runs on every later unparsed tick.
                    if (this.mNumChecksStreamLoadLock > ADMpegVideo.MAX_CHECKS_FOR_STREAM_LOAD_LOCK)
                    {
                        setFrameRate();
                    }
                }
            }
        }

        private void mLiveViewHealthTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            // SignalTime is the moment the timer fired. A call that reaches the UI thread a whole
            // interval after its signal is a stale one and is dropped; any other delay is normal
            // (the clock here counts in microseconds, so nearly every call has some).
            TimeSpan ts = DateTime.Now.Subtract(e.SignalTime);
            if (ts.TotalMilliseconds >= mLiveViewHealthTimer.Interval)
            {
                //Timer elapsed event being called before the object is disposed
                return;
            }
            // A non-zero decoder error flag wins over the frame check: the video is stopped and
            // the error is reported instead of retrying.
            if (this.veMpeg4DecoderCtrl1.DecoderErrFlag != 0)
            {
                this.stopVideo();
                this.showDecoderErrorMsg(this.veMpeg4DecoderCtrl1.DecoderErrFlag);
            }
            else
            {
                // Progress is measured against the count stored on the previous tick, so any new
                // frame counts as healthy and ends a reconnection in progress.
                if (this.veMpeg4DecoderCtrl1.DecodedFrameCtr > this.mDecodedFrameTempCtr)
                {                   
                    if (this.mLblStatus.Visible)
                        showStatus("", false);
                    this.mReconnectionInProgress = false;
                    this.mDecodedFrameTempCtr = this.veMpeg4DecoderCtrl1.DecodedFrameCtr;
                }
                else if (this.mDecodedFrameTempCtr > 5)
                {
                    CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "restartLiveVideo for ", this.mRTSPUrl + ", Num frames decoded " + this.mDecodedFrameTempCtr.ToString());
                    if (this.mNumRTSPReconnectionAttempts == 0)
                        showStatus("Lost Connection to NVR...reconnecting", true);
                    this.mReconnectionInProgress = true;
                    this.restartLiveVideo();
                }
            }
        }
        #region RECORDED VIDEO_METHODS


        private void MPEGFileDwnld_OnDownloadComplete(object sender, string vzIP, string camIndex)
        {
            System.Diagnostics.Debug.WriteLine("Download Complete: No of items in playlist:" + mPlayList.Count);
            // Export is stopped once the downloader reports the whole range is complete; files
            // already queued stay in the playlist.
            MPEGFileDwnld.stopExport();
        }

        private void MPEGFileDwnld_OnFileDownloadedToDisk(object sender, string fullFilePathStr)
        {
            try
            {

                if (File.Exists(fullFilePathStr))
                {
                    VxMPEGPlayListItem playListItm = new VxMPEGPlayListItem(fullFilePathStr, null, null, this);
                    // Comparing with PreviousFileName drops a repeated notification for the same
                    // path, so a file is added as a track only once in a row. A null
                    // PreviousFileName throws here and is logged by the catch below.
                    if (PreviousFileName.Equals("") || PreviousFileName != fullFilePathStr)
                    {
                        PreviousFileName = fullFilePathStr;
                        playListItm.TrackStartTime = this.getStartTimeFromFileName(fullFilePathStr);
                        if (mPlayList != null)
                        {
                            mPlayList.AddTrack(playListItm);
                            // A current position of -1 means nothing is playing yet, so the first
                            // downloaded file starts playback and sets mdtFileTime.
                            if (mPlayList.GetCurrentTrackPos() == -1)
                            {
                                mdtFileTime = playListItm.TrackStartTime;
                                mPlayList.PlayNextTrack();

                            }                        
                        }                        
                    }
                }                
            }
            catch (System.NullReferenceException nEx)
            {
                CommonLib.logError(Application.ProductName, "MPEGFileDwnld_OnFileDownloadedToDisk", nEx);
            }
            catch (Exception ex)
            {
                CommonLib.logError(Application.ProductName, "MPEGFileDwnld_OnFileDownloadedToDisk", ex);
            }
        }

        /// <summary>
        /// Gets a track's start time from a name shaped like prefix-YYYY-MM-DD-hh_mm_ss.mp4. If the
        /// name is not in that shape, it falls back to the fetch time plus the container manager's
        /// total seconds.
        /// </summary>
        private DateTime getStartTimeFromFileName(String FileName)
        {
            DateTime dtStartTime = mdtCurrFetchTime.AddSeconds(mobjContainerMgr != null ? mobjContainerMgr.miTotalSeconds : 0);
            try
            {
                // Each TrimEnd strips every trailing copy of its character in turn, which removes
                // ".mp4". The 'p' keeps a seconds value ending in 4 safe; a name without the
                // extension but ending in 4 would lose digits.
                FileName = FileName.TrimEnd('4').TrimEnd('p').TrimEnd('m').TrimEnd('.');
                FileInfo fileInfo = new FileInfo(FileName);
                // The split uses only the file name, not the directory, so it needs exactly four
                // dashes. A prefix that contains a dash makes the count wrong, and the fallback
                // time is kept.
                string[] parts = fileInfo.Name.Split('-');

                if (parts != null)
                {
                    if (parts.Length.Equals(5))
                    {
                        String[] timeComps = parts[4].Split('_');
                        if (timeComps != null)
                        {
                            if (timeComps.Length.Equals(3))
                            {
                                // Index 0 is the prefix and is ignored. A non-numeric part or an
                                // out-of-range value throws; the throw is logged, and the fallback
                                // time is returned.
                                dtStartTime = new DateTime(int.Parse(parts[1]), int.Parse(parts[2]), int.Parse(parts[3]), int.Parse(timeComps[0]), int.Parse(timeComps[1]), int.Parse(timeComps[2]));

                            }
                        }
                    }
                }

                
            }
            catch (Exception ex)
            {
                CommonLib.logError(MODULE_NAME, "getStartTimeFromFileName", ex);
            }
            return dtStartTime;
        }

        /// <summary>
        /// Errors are sorted by the text of the exception or the message. A timeout counts as "no
        /// recordings" only while the playlist is empty; once tracks exist it is just logged.
        /// Thread aborts are ignored, and any other error is dropped.
        /// </summary>
        private void MPEGFileDwnld_OnErrorOccured(System.Exception ex, string msg)
        {
            if ((ex != null) && (ex.ToString().Contains("TimeoutException")))
            {
                if ((this.mPlayList != null) && (this.mPlayList.Count > 0))
                    CommonLib.logError(MODULE_NAME, "MPEGFileDwnld_OnErrorOccured", ex);
                else
                    this.showStatus("No Recordings found:" + ex.Message);
            }
            else if ((ex != null) && (ex.ToString().Contains("ThreadAbortException"))) { }
            else if ((msg != "") && (msg.Contains("Timeout")))
            {
                if ((this.mPlayList != null) && (this.mPlayList.Count > 0))
                    CommonLib.logError(MODULE_NAME, "MPEGFileDwnld_OnErrorOccured", msg);
                else
                    this.showStatus(msg);
            }
        }

        #endregion

        #region DIGITAL PTZ METHODS
        /// <summary>
        /// Rescales the saved zoom rectangle from the control size the preset was saved at to the
        /// current size. For example, TLX 100 saved at width 400 becomes 200 at width 800. The zoom
        /// value and thumbnail marks are copied without scaling. A saved size of zero gives
        /// infinite or NaN coordinates, because this is float division.
        /// </summary>
        public void setDigitalPTZValue(DigitalPreset PresetVal)
        {
            float ctrlWidth = PresetVal.mfCtrlWidth;
            float ctrlHeight = PresetVal.mfCtrlHeight;
            mfDZoomValue = PresetVal.mfDigPreDZoomValue;
            mfDZoomRectTLX = this.Width * PresetVal.mfDigPreZoomRectTLX / ctrlWidth;
            mfDZoomRectTLY = this.Height * PresetVal.mfDigPreZoomRectTLY / ctrlHeight;
            mfDZoomRectWidth = this.Width * PresetVal.mfDigPreZoomRectWidth / ctrlWidth;
            mfDZoomRectHeight = this.Height * PresetVal.mfDigPreZoomRectHeight / ctrlHeight;
            mfThumbnailMarkBRX = PresetVal.mfDigPreTNMarkBRX;
            mfThumbnailMarkBRY = PresetVal.mfDigPreTNMarkBRY;
            mfThumbnailMarkTLX = PresetVal.mfDigPreTNMarkTLX;
            mfThumbnailMarkTLY = PresetVal.mfDigPreTNMarkTLY;
        }

        private void raiseDigitalPTZChanged()
        {
            // The current width and height are stored in the preset so that setDigitalPTZValue can
            // rescale the rectangle later.
            DigitalPreset preset = new DigitalPreset(NvrIP, CameraName, CamIndex, 1, (float)this.Width, (float)this.Height, mfDZoomValue, mfDZoomRectWidth, mfDZoomRectHeight, mfDZoomRectTLX, mfDZoomRectTLY, mfThumbnailMarkTLX, mfThumbnailMarkTLY, mfThumbnailMarkBRX, mfThumbnailMarkBRY);
            if (DigitalPTZChanged != null)
                DigitalPTZChanged(preset);
        }
        #endregion

        #region EVENTS
        public delegate void FinDispSecHandler(object sender, DateTime dtvalue);

        public delegate void DisplayCallBack();

        private delegate void StreamHandler();

        public delegate void DownloadCompleteHandler(object sender, string vzIP, string camIndex);
        #endregion

        #region DELEGATES
        public delegate void Button_MouseDownHandler(object sender, CommonLib.BtnType enumBtnType, MouseEventArgs e);
        public delegate void PbThread_EndDownHandler();
        public delegate void DigitalPTZChangedHandler(DigitalPreset PTZVal);
        /// <summary>
        /// Used by decoderStopped to send _decoderStopped to the UI thread through Invoke.
        /// </summary>
        private delegate void GenericCallback(object data);
        private delegate void SetLabelCallback(String text);
        private delegate void ShowThumbNailCallback(bool bShow);
        private delegate void SetLabelVisibleCallback(String text, bool bShow);
        private delegate void StreamHandlerCallback();
        private delegate void SetStatusTextCallback(String text);
        private delegate void SetStatusCallback(bool bShow);
        private delegate void SetDebugTextCallback(String text);        
        #endregion

        #region MESSAGES
        /// <summary>
        /// Pack 1 with sequential layout gives the 14-byte BMP file header (2+4+2+2+4) with no
        /// padding between fields.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1)]
        internal struct BITMAPFILEHEADER
        {
            public short bfType;
            public int bfSize;
            public short bfReserved1;
            public short bfReserved2;
            public int bfOffBits;
        }        
        #endregion

        #region ENUMS        
        public enum ePLAYBACK_ABORT { NONE, BAD_MP4_FILE, OFFSET_OUT_OF_RANGE }
        /// <summary>
        /// STREAM_NOT_LOADED keeps mRTSPStreamLoadTimer polling. Either of the other two values
        /// ends the polling and resets its counters.
        /// </summary>
        enum eSTREAM_LOAD_STATUS { STREAM_NOT_LOADED, STREAM_LOAD_SUCCEEDED, STREAM_LOAD_FAILED }
        #endregion

        #region CLASSES
        /// <summary>
        /// Describe an iso object
        /// </summary>
        private class IsoMin
        {
            private int iValue;
            private string strDisplay;

            public string DisplayMem
            {
                get
                {
                    return strDisplay;
                }
            }
            public int ValueMem
            {
                get
                {
                    return iValue;
                }
            }

            public IsoMin(string pstrDisplayMem, int piValueMem)
            {
                this.strDisplay = pstrDisplayMem;
                this.iValue = piValueMem;
            }
        }

        
        #endregion                
        
        #region Added for Playing recorded video

        /// <summary>
        /// A playlist track that forwards playback commands to the owning control. The item name is
        /// the full path of the downloaded file, and Play passes it to playFile.
        /// </summary>
        public class VxMPEGPlayListItem : VxPlayListItem
        {
            ADMpegVideo mCtrlRecPlayBackUI;
            /// <summary>
            /// Leaves the control reference null, so Pause, Play and StopPlayback work only on
            /// items built with the four-argument constructor.
            /// </summary>
            public VxMPEGPlayListItem()
            {

            }

            public VxMPEGPlayListItem(String strItmName, String strItmURL, String strItmInfo, ADMpegVideo ctrlRecPlayBackUI)
            {
                SetParams(strItmName, strItmURL, strItmInfo);
                this.mCtrlRecPlayBackUI = ctrlRecPlayBackUI;
            }

            public override int GetTrackLength()
            {
                // Returns -1 for every track, and IsPlaying below always returns false.
                return -1;
            }

            public override void Pause()
            {
                mCtrlRecPlayBackUI.PAUSE = true;
            }

            public override void Play()
            {
                mCtrlRecPlayBackUI.playFile(GetPlaylistItemName());
            }

            public override void StopPlayback()
            {
                mCtrlRecPlayBackUI.stopPlayback();
            }

            public override bool IsPlaying()
            {
                return false;
            }
        }
        #endregion

        #region APPLICATION-PATH ASSIGNMENT
        /// <summary>
        /// These static fields are set once when the type is initialised. The startup path is built
        /// under the common application data folder using '/', while the registry path is a
        /// relative key that uses backslashes.
        /// </summary>
        private static String AppDataPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
        private static String AppStartupPath = AppDataPath + "/CalraNia/" + Application.ProductName;
        private static String AppRegPath = "CalraNia\\" + Application.ProductName;
        #endregion
    }

    /// <summary>
    /// Each constructor sets only one field, so the other keeps its default (false or null) until
    /// its property setter is called.
    /// </summary>
    public class EventArgsNVRReconnect : EventArgs
    {
        bool _status;
        string _msg;
        
        public EventArgsNVRReconnect(bool status)
        {
            this._status = status;
        }

        public EventArgsNVRReconnect(string msg)
        {
            this._msg = msg;
        }
        public bool Status
        {
            get
            {
                return _status;
            }
            set
            {
                this._status = value;
            }
        }
        
        public string StatusMsg
        {
            get
            {
                return this._msg;
            }
            set
            {
                this._msg = value;
            }
        }
        
    }
  
}
