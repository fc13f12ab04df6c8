/*
 * Runs a video user control in three playback modes and manages its digital zoom window. showVideo
 * chooses the path from the mode. A single file or a playlist is handed to playFromFile. Recorded
 * NVR video is checked against the server clock, the display state is reset, a display thread is
 * started and an export begins through MPEGFileDwnld. stopVideo either stops the decoder under
 * mODecodeSync and then calls stopPlayback, or passes live mode to stopLiveVideo. The zoom window
 * is kept in control coordinates in the mfDZoomRect fields and mirrored to a thumbnail marker at
 * one fifth scale; the mouse handlers move or resize it. The frame buffer is drawn under
 * lock(this), the same lock the display threads use.
 */
using System;
using System.Windows.Forms;
using System.Threading;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Drawing.Drawing2D;
using Mivibex.VxPlayListLib;
using static PelneMex.CommonLib;
using JaldeVan;
using System.Timers;
using System.Net;

namespace PelneMex.VideoControls
{
    public partial class ADMpegVideo : UserControl
    {

        /// <summary>
        /// Only the colour-conversion failure flag produces a message; every other flag falls
        /// through the switch and nothing is shown.
        /// </summary>
        private void showDecoderErrorMsg(VEMpeg4DecoderCtrl.eDECODER_ERROR_FLAGS flag)
        {
            switch (flag)
            {

                case VEMpeg4DecoderCtrl.eDECODER_ERROR_FLAGS.COLOR_CONVERSION_FAILED:
                    showStatus("Cannot read stream from this camera", true);
                    break;

            }

        }

        /// <summary>
        /// Rebuilds the internal playlist from the caller's list, which is only read. Each item is
        /// rewrapped as an MPEG item bound to this control, with its start time parsed from the
        /// item's name. An existing internal list is cleared and reused rather than replaced.
        /// </summary>
        public void setPlayList(VxPlayList Playlist)
        {
            if (mPlayList == null)
            {
                mPlayList = new VxPlayList();
            }
            else
                mPlayList.Clear();
            for (int iCount = 0; iCount < Playlist.Count; iCount++)
            {
                VxPlayListItem itemToTreat = (VxPlayListItem)Playlist[iCount];
                VxMPEGPlayListItem vmpegPlayListItem = new VxMPEGPlayListItem(itemToTreat.GetPlaylistItemName(), null, null, this);
                vmpegPlayListItem.TrackStartTime = getStartTimeFromFileName(itemToTreat.GetPlaylistItemName());

                mPlayList.AddTrack(vmpegPlayListItem);
            }
        }

        /// <summary>
        /// Starts playback in the requested mode. FromFile and FromPlaylist give a file name to
        /// playFromFile, always going forward. RecVideo validates the NVR time, shifts start and
        /// end by the time offset, resets display state and starts the export. Exceptions escaping
        /// the body are logged and not rethrown, so callers get no failure signal.
        /// </summary>
        public void showVideo(PelneMex.CommonLib.PlayerMode Mode, string FileName, VxPlayList Playlist, DateTime StartTime, DateTime EndTime, string RecordingDest, string ServerName)
        {
            try
            {
                //reset GOP size
                veMpeg4DecoderCtrl1.GOPSizeComputed = false;

                // In file mode the fetch time and the file time both start at the time encoded in
                // the file name, so position is measured from the file's own start.
                if (Mode.Equals(PelneMex.CommonLib.PlayerMode.FromFile))
                {
                    if ((FileName != null) && (FileName != ""))
                    {
                        mdtCurrFetchTime = getStartTimeFromFileName(FileName);
                        mdtFileTime = mdtCurrFetchTime;
                        playFromFile(FileName, FORWARD);
                    }
                    else
                        showStatus("File name not specified");
                }
                else if (Mode.Equals(PelneMex.CommonLib.PlayerMode.FromPlaylist))
                {
                    // A non-empty caller playlist replaces the internal one; with none, an already
                    // loaded internal playlist is resumed by passing an empty name.
                    if (Playlist != null && Playlist.Count > 0)
                    {
                        setPlayList(Playlist);
                        int trackIndex = 0;
                        // trackIndex is filled in by the search; a StartTime that falls in no
                        // track gives null, and playback is then started with an empty name
                        // instead.
                        VxMPEGPlayListItem ourTrack = (VxMPEGPlayListItem)mPlayList.SearchForTrackWithinTime(StartTime, ref trackIndex);
                        if (ourTrack != null)
                        {
                            // The caller's playlist and the internal copy that playback uses are
                            // positioned on the matched track; the file's time is the track's start.
                            Playlist.Seek(trackIndex, false);
                            mPlayList.Seek(trackIndex, false);
                            // The fetch time is the requested StartTime while mdtFileTime is the
                            // track's start, so the two differ by how far into the track playback
                            // begins.
                            mdtCurrFetchTime = StartTime;
                            mdtFileTime = ourTrack.TrackStartTime;
                            playFromFile(ourTrack.GetPlaylistItemName(), FORWARD);
                        }
                        else
                            playFromFile("", FORWARD);
                    }
                    else if (mPlayList != null && mPlayList.Count > 0)
                    {
                        playFromFile("", FORWARD);
                    }
                    else showStatus("No items in the Playlist");
                }
                else if (Mode.Equals(PelneMex.CommonLib.PlayerMode.RecVideo))
                {
                    // A previous recorded session is torn down before the new one is set up, which
                    // also drops mPlayList and aborts the old display thread.
                    if (mbWasPreviouslyStarted)
                        stopPlayback();
                    if (this.Visible.Equals(true))
                        setStatusBarText("");
                    // Pause, stop and sync are enabled before any validation, so they stay enabled
                    // even when a later check returns early.
                    btnPause.Enabled = true;
                    btnStop.Enabled = true;
                    btnSync.Enabled = true;
                    //checking for recorder start destination
                    if (RecordingDest != null && System.IO.Directory.Exists(RecordingDest))
                    {
                        // Only one export may run at a time: while a download is in progress the
                        // request is refused and the user is asked to retry. Without a downloader
                        // object the method returns with no message.
                        if (MPEGFileDwnld != null)
                        {
                            if (MPEGFileDwnld.IsDownloading)
                            {
                                showStatus("Stopping previous download...Please try again momentarily");
                                return;
                            }
                            // The downloader is re-initialized on each request with this control's
                            // camera, address and credentials, using the MPEG codec.
                            MPEGFileDwnld.recordingInit(NvrIP, CamIndex.ToString(), ServerName, "", CameraName, "", CameraBrand,
                                       RecordingDest, UserName, Password, VideoCodec.MPEG);
                            if ((mPlayList != null) && (mPlayList.GetNumTracks() > 0))
                                mPlayList.ClearPlayList();

                        }
                        else
                            return;
                    }
                    DateTime dtNVRDate;
                    string strNvrTime;
                    // Everything below needs an NVR address; without one only "No Camera Loaded"
                    // is shown.
                    if (NvrIP != null && NvrIP != "")
                    {
                        try
                        {
                            // The server clock is fetched and parsed first; a failure in either
                            // the fetch or the parse shows a status, logs the error and ends the
                            // call.
                            strNvrTime = mObjCgiCtrl.getZerverTime(0);
                            dtNVRDate = DateTime.Parse(strNvrTime);
                        }
                        catch (Exception e)
                        {
                            showStatus("Unable to contact NVR: " + NvrIP + ", Please Try again");
                            PelneMex.CommonLib.logError(MODULE_NAME, "showVideo", e);
                            return;
                        }
                        try
                        {
                            // Example: with an offset of 36000000000 ticks (one hour), a StartTime
                            // of 10:00 becomes a fetch time of 09:00.
                            mdtCurrFetchTime = StartTime;
                            if (mlVZTimeOffset != 0)
                                mdtCurrFetchTime = mdtCurrFetchTime.AddTicks(-1 * mlVZTimeOffset);//Serverside would add, so to counter-act the effect ticks have to be deducted.
                        }
                        catch (Exception)
                        {
                            showError("Not a valid time format");
                            return;
                        }
                        // A parsed year of 1900 or earlier skips the check. CompareTo returning
                        // less than 1 means the NVR time is at or before the fetch time, so a
                        // start that is not strictly in the server's past is rejected.
                        if (dtNVRDate.Year > 1900 && dtNVRDate.CompareTo(mdtCurrFetchTime) < 1)
                        {
                            showStatus("Playback Start time should be less than the Current NVR time: " + dtNVRDate.ToString());
                            return;
                        }
                        //Used forplayback mode
                        mdtEndTime = EndTime;
                        // The end time is shifted by the same offset as the start, so the
                        // requested duration is unchanged.
                        if (mlVZTimeOffset != 0)
                            mdtEndTime = mdtEndTime.AddTicks(-1 * mlVZTimeOffset);//Serverside would add, so to counter-act the effect ticks have to be deducted.
                        // These flags mark a started session: mbWasPreviouslyStarted makes the
                        // next RecVideo call stop this one first, and mbEndTimeReached decides
                        // which message stopPlayback shows.
                        mbEndTimeSet = true;
                        mbWasPreviouslyStarted = true;
                        mbEndTimeReached = false;
                        btnPrint.Enabled = true;

                        // Raises the per-host connection limit for the NVR endpoint to 64 rather
                        // than the ServicePointManager default, so parallel requests to it can run
                        // at once.
                        mServicePoint = ServicePointManager.FindServicePoint(new Uri(CommonLib.ProtocolPrefix + NvrIP));
                        mServicePoint.ConnectionLimit = 64;

                        // The date picker and the hour and minute combos are set from the fetch
                        // time; using the hour and minute directly as SelectedIndex requires the
                        // combos to list 0-23 and 0-59 in order.
                        dtTimePickStartDate.Value = mdtCurrFetchTime;
                        cmbHour.SelectedIndex = mdtCurrFetchTime.Hour;
                        cmbMin.SelectedIndex = mdtCurrFetchTime.Minute;
                        cmbHourIso.SelectedIndex = cmbHour.SelectedIndex;
                        cmbMinIso.SelectedIndex = cmbMin.SelectedIndex;

                        // The split fields feed setLocalRecordingDates below, which takes the
                        // start hour, minute and second separately.
                        miYear = mdtCurrFetchTime.Year;
                        miMonth = mdtCurrFetchTime.Month;
                        miDay = mdtCurrFetchTime.Day;
                        miHour = mdtCurrFetchTime.Hour;
                        miMin = mdtCurrFetchTime.Minute;
                        miStartSec = mdtCurrFetchTime.Second;



                        // Display state is reset before the thread starts: zoom off and the
                        // thumbnail marker spanning the whole thumbnail, e.g. 0,0 to 159,119 for a
                        // 160x120 thumbnail.
                        mbIsFirstFrametoDisp = true;
                        mbImageAvailable = false;
                        bDirectionChanged = false;
                        mfDZoomValue = 0;
                        mfThumbnailMarkTLX = 0;
                        mfThumbnailMarkTLY = 0;
                        mfThumbnailMarkBRX = mPicThumbNail.Width - 1;
                        mfThumbnailMarkBRY = mPicThumbNail.Height - 1;

                        // A new container manager and display thread are created for each session;
                        // stopPlayback clears this manager and aborts this thread.
                        mobjContainerMgr = new containerMgr();
                        mTDisplayThread = new Thread(dispVideoMultiBuffThread);
                        mTDisplayThread.Name = THREAD_NAME_FOR_PLAYBACK_DISPLAY;
                        mTDisplayThread.Start();

                        bPlayingVideo = true;

                        mPlayList = new VxPlayList();
                        ShowNextSecond = false;
                        // The downloader gets both ends of the range before startExport; the end's
                        // hour, minute and second come from the offset-adjusted mdtEndTime.
                        MPEGFileDwnld.setLocalRecordingDates(mdtCurrFetchTime, mdtEndTime, miHour, miMin, miStartSec, mdtEndTime.Hour, mdtEndTime.Minute, mdtEndTime.Second);
                        MPEGFileDwnld.startExport();
                    }
                    else
                    {
                        showStatus("No Camera Loaded");
                    }
                }
            }
            catch (Exception ex)
            {
                PelneMex.CommonLib.logError(MODULE_NAME, "showVideo", ex);
            }
        }


        /// <summary>
        /// Sizes the frame buffers by camera type. The listed brands or MegaPixelCamera get 15 *
        /// 1024 * 1024 = 15728640 bytes; other brands get 5 MB. With no CameraBrand the previous
        /// mBMPMemoryAllocSize is kept. Display and thumbnail buffers are only made when image
        /// acceleration is on. Fish-eye buffers are only made when the call does not come from that
        /// property and the fish-eye library is loaded.
        /// </summary>
        private void allocateMemoryForDecoding(bool bFromImgAcclProp)
        {
            if (CameraBrand != null && CameraBrand != "")
            {
                // Brand matching is a substring test, so a brand string containing one of these
                // names anywhere counts as a match.
                if ((CameraBrand.IndexOf(ARECONT) >= 0 || CameraBrand.IndexOf(IQEYE) >= 0 || CameraBrand.IndexOf(VZ_DEMO_CAM) >= 0)
                    || (MegaPixelCamera.Equals(true)))
                {
                    mBMPMemoryAllocSize = 15 * 1024 * 1024;
                }
                else
                {
                    mBMPMemoryAllocSize = 5 * 1024 * 1024;
                }
            }
            //allocate memory for img displayed.
            if (UseImgAccl.Equals(true))
            {
                mDispVideoBMPBytes = new byte[mBMPMemoryAllocSize];
                mThumnailBMPBytes = new byte[mBMPMemoryAllocSize];
            }
            //serialized bitmap buffers for the fish eye library
            if (bFromImgAcclProp.Equals(false) && mbLoadFishEyeLib)
            {
                // The source buffer is made once and reused, sized from the maximum source
                // dimensions; the destination buffers are reallocated on every such call from the
                // current destination size.
                if (mSrcBMPBytesSerial == null)
                {
                    mSrcBMPBytesSerial = new byte[LS_CalculateSerializedBitmapSize(miMaxSourceHeight, miMaxSourceWidth, 24)];
                }
                mDestBMPBytesSerial = new byte[LS_CalculateSerializedBitmapSize(miDestWidth, miDestHeight, 24)];
                // The display copy has room for a bitmap file header in front of the serialized
                // destination bitmap.
                mDoDispVideoDestBMPBytes = new byte[LS_CalculateSerializedBitmapSize(miDestWidth, miDestHeight, 24) + BMPFILE_HEADERLEN];
            }
        }

        //This method starts the ZApp Video playback streaming without depending on the decoder. This is started as soon as 
        //camera is added to the dynamic tree in TDesktop
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void startLiveVideoInThumbnail()
        {
            //for displaying ZApp Live Vieww inside the application
            mfDZoomValue = 0;
            // The zoom is reset on every call, whether or not live video is enabled, so the
            // thumbnail marker covers the full thumbnail.
            mfThumbnailMarkTLX = 0;
            mfThumbnailMarkTLY = 0;
            mfThumbnailMarkBRX = mPicThumbNail.Width - 1;
            mfThumbnailMarkBRY = mPicThumbNail.Height - 1;
            // Live threads are only created when live video is enabled and an NVR address is set;
            // the method is synchronized on the instance, so concurrent callers run it one after
            // another.
            if (SHOWLIVEVIDEO.Equals(true) && NvrIP != null && NvrIP != "")
            {
                //initialize the display thread and fetch thread
                mTDispLiveThread = new Thread(displayLiveVideoThread);
                mTDispLiveThread.Start();
                mTFetchLiveThread = new Thread(fetchLiveVideoThread);
                mTFetchLiveThread.Start();

            }
        }

        /// <summary>
        /// Stops whichever mode is active. Outside live mode the decoder is stopped and its flags
        /// are set under mODecodeSync, and PulseAll wakes threads waiting on that object so they
        /// see mIsDecoderStopped. stopPlayback runs only after the lock is released. In live mode
        /// the remembered RTSP URL is cleared first, so stopLiveVideo takes its stop path instead
        /// of replaying the stream.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void stopVideo()
        {
            try
            {
                if (mbPlayerMode.Equals(PelneMex.CommonLib.PlayerMode.Live) == false)
                {
                    lock (mODecodeSync)
                    {
                        veMpeg4DecoderCtrl1.stopDecoding();
                        //stop streaming
                        mIsDecoderStopped = true;
                        mIsDecoding = false;
                        Monitor.PulseAll(mODecodeSync);
                    }
                    PelneMex.CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "stopVideo", "Out of Lock - stopDecoding Thread " + Thread.CurrentThread.ManagedThreadId);
                    stopPlayback();
                    PelneMex.CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "stopVideo", "stopPlayback invoked by Thread " + Thread.CurrentThread.ManagedThreadId);
                }
                else
                {
                    mCurrRTSPUrl = ""; //When user clicks on "Stop" after live streaming. 
                    stopLiveVideo(true, mIsDisposing);
                }

            }
            catch (Exception ex)
            {
                PelneMex.CommonLib.logError(MODULE_NAME, "stopVideo", ex);
            }
        }

        /// <summary>
        /// Acts on the live stream's load state, which is read under mOLiveDisplaySync. It returns
        /// at once while mAllowLiveStreaming is set. During NVR reconnection it only records the
        /// stop and raises OnStopVideoDuringReconnect. If not loaded, the display thread is told to
        /// stop. If loaded, the timers stop, the display is told to stop, and the decoder is
        /// stopped on its own thread. Any other state with a remembered URL re-authenticates and
        /// replays.
        /// </summary>
        private void stopLiveVideo(bool showStatusMsg, bool isDisposing)
        {
            if (mAllowLiveStreaming.Equals(true))
                //Your attempt to stop live video should succeed once auto-reconnection completes.
                return;
            if (mReconnectionInProgress.Equals(true))
            {
                mVideoStoppedDuringNVRReconnection = true;
                this.OnStopVideoDuringReconnect(this, new EventArgsNVRReconnect(true));
                return;
            }
            showStatus("Stopping...Please wait", showStatusMsg);
            eSTREAM_LOAD_STATUS retVal = eSTREAM_LOAD_STATUS.STREAM_NOT_LOADED;
            lock (mOLiveDisplaySync)
            {
                retVal = mIsLiveStreamLoaded;
            }
            if (retVal == eSTREAM_LOAD_STATUS.STREAM_NOT_LOADED)
            {
                lock (mOLiveDisplaySync)
                {
                    // Setting mStopLiveDisplay and pulsing wakes the display thread so it can
                    // leave by itself; nothing is killed here.
                    mStopLiveDisplay = true;
                    Monitor.PulseAll(mOLiveDisplaySync);
                }
                mVideoStopped = true;
                return;
            }
            else if (retVal == eSTREAM_LOAD_STATUS.STREAM_LOAD_SUCCEEDED)
            {
                stopLiveViewTimers();
                //Throw away the live stuff immediately
                lock (mOLiveDisplaySync)
                {
                    mStopLiveDisplay = true;//Should not be killing here. Let the displayLiveVideo thread take care.
                    Monitor.PulseAll(mOLiveDisplaySync);
                }

                mVideoStopped = true;
                // The stop thread is only started while mStopDecoderThreadEnabled is false, and
                // setting it afterwards keeps a second stop request from starting another one.
                if (veMpeg4DecoderCtrl1 != null && mStopDecoderThreadEnabled.Equals(false))
                {
                    mTStopLiveDecodingThread = new Thread(stopDecoder);
                    // The decoder, the message flag and the disposing flag go to stopDecoder as
                    // one object array, so this caller does not block on the stop.
                    mTStopLiveDecodingThread.Start(new Object[] { veMpeg4DecoderCtrl1, showStatusMsg, isDisposing });
                    mStopDecoderThreadEnabled = true;                    
                }
             
            }
            else
            {

                if (System.String.IsNullOrEmpty(mCurrRTSPUrl).Equals(false))
                {
                    //To counter a thread synchornization issue, where the user quickly clicks stop and plays, often times the 
                    //stream fails. This stop-handling coudl have been due to a response from a previous stop request.
                    //To counter for  that scenario we authenticate once more and retry for RTSP Url. 
                    authenticateRTSP(mCurrRTSPUrl);
                    // mAllowLiveStreaming is set before playLiveVideo, and while it stays set,
                    // further stop requests return at the top of this method.
                    mAllowLiveStreaming = true;
                    PelneMex.CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "stopLiveVideo", "Calling playLiveVideo from stopLiveVideo mCurrRTSPUrl not null");
                    playLiveVideo(mCurrRTSPUrl);
                    return;
                }
                else
                    showStatus("No video available", true);
                // With no URL to retry, streaming is allowed again after the "No video available"
                // message.
                mAllowLiveStreaming = true;
            }

        }




        /// <summary>
        /// Tears down a recorded or file playback session. Each risky step has its own try, so a
        /// failure there is logged and the later steps still run. It clears the container buffers,
        /// aborts the display thread, disposes the frame buffer, drops the playlist, stops any
        /// export and shows the final status. bPlayingVideo is cleared after the outer try, so it
        /// is reset even when an exception was caught.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void stopPlayback()
        {
            try
            {
                setDebugText("");
                try
                {
                    if (mobjContainerMgr != null)
                    {
                        mobjContainerMgr.clearBuffers();
                        mobjContainerMgr = null;
                    }
                }
                catch (Exception e)
                {
                    PelneMex.CommonLib.logError(MODULE_NAME, "stopPlayback: disposeCtrMgr", e);
                }

                mThumnailBMPBytes = null;
                mbWasPreviouslyStarted = false;
                btnSync.Enabled = false;
                try
                {
                    if (mTDisplayThread != null)
                    {
                        // Pause is lifted and the queued frames are dropped before the display
                        // thread is aborted.
                        PAUSE = false;
                        alDisplayBuffer.Clear();
                        mTDisplayThread.Abort();
                    }
                    if (mBMImageBuffer != null)
                        mBMImageBuffer.Dispose();
                }
                catch (Exception e)
                {
                    PelneMex.CommonLib.logError(MODULE_NAME, "stopPlayback: mTDisplayThread -", e);
                }
                if ((mPlayList != null) && (mPlayList.Count > 0))
                    mPlayList.Clear();
                mPlayList = null;
                PreviousFileName = "";

                if (this.Visible.Equals(true))
                    setStatusBarText(STOPPED);
                btnPrint.Enabled = false;
                showThumbnail(false);
                try
                {
                    // bPlayingVideo, which showVideo sets when it starts an export, gates the call
                    // to stopExport.
                    if (bPlayingVideo)
                        MPEGFileDwnld.stopExport();
                }
                catch (Exception e)
                {
                    PelneMex.CommonLib.logError(MODULE_NAME, "stopPlayback: stopExport", e);
                }
                // The final status depends on whether the end time was reached before stopping.
                if (mbEndTimeReached)
                {
                    showStatus("End Time Reached");
                }
                else
                {
                    PelneMex.CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "stopPlayback", "Setting status Ready");
                    showStatus("Ready");
                }
            }
            catch (Exception e)
            {
                PelneMex.CommonLib.logError(MODULE_NAME, "stopPlayback", e);
            }
            bPlayingVideo = false;
        }

        /// <summary>
        /// Replaces mObjCgiCtrl, the same object showVideo uses for the server time, with a fresh
        /// one carrying the stored credentials. When the URL path has the form .../cameraN.sdp, it
        /// requests the live RTSP URL for camera N. Example: path /camera3.sdp gives indexOfmid 1
        /// and indexOfsdp 8, so the substring from 7 of length 1 is 3. Both markers are matched
        /// ignoring case. Parse failures are logged, not thrown, and an empty URL does nothing.
        /// </summary>
        private void authenticateRTSP(string rtspUrl)
        {
            //authenticate again
            if (System.String.IsNullOrEmpty(rtspUrl).Equals(false))
            {
                //rtsp://${ip}:554/camera${camera#}.sdp"
                mObjCgiCtrl = new VZCGIControl(NvrIP);
                mObjCgiCtrl.USERNAME = UserName;
                mObjCgiCtrl.PASSWORD = Password;
                //extractcam#
                try
                {
                    System.Uri urltoOpen = new Uri(rtspUrl);
                    string uristring = urltoOpen.LocalPath;
                    string midString = "camera";
                    int indexOfmid = uristring.IndexOf(midString, 0, StringComparison.CurrentCultureIgnoreCase);
                    int indexOfsdp = uristring.IndexOf(".sdp", 0, StringComparison.CurrentCultureIgnoreCase);
                    if ((indexOfmid >= 0) && (indexOfsdp > indexOfmid))
                    {
                        int lenOfmidString = midString.Length;
                        string sCamnum = uristring.Substring((indexOfmid + lenOfmidString), (indexOfsdp - (indexOfmid + lenOfmidString)));
                        int camnum = Convert.ToInt32(sCamnum);
                        mObjCgiCtrl.getLiveViewRTSP_URL(camnum);
                    }
                }
                catch (Exception ex)
                {
                    PelneMex.CommonLib.logError(MODULE_NAME, "authenticateRTSP", ex);
                }
            }
        }
        /// <summary>
        /// Removes every handler now on the three live-stream events, then subscribes this
        /// control's own handlers, so repeated calls leave exactly one of each instead of stacking
        /// duplicates. Each invocation list is copied before unsubscribing, so entries can be
        /// removed while looping.
        /// </summary>
        private void registerLiveStreamEventHandlers()
        {
            if (OnStreamLoaded != null)
            {
                Delegate[] EventChain3 = OnStreamLoaded.GetInvocationList();
                foreach (MulticastDelegate d in EventChain3)
                {
                    OnStreamLoaded -= (StreamHandler)d;
                }
            }
            if (OnStreamLoadFailed != null)
            {
                Delegate[] EventChain4 = OnStreamLoadFailed.GetInvocationList();
                foreach (MulticastDelegate d in EventChain4)
                {
                    OnStreamLoadFailed -= (StreamHandler)d;
                }
            }
            if (OnDecoderStopped != null)
            {
                Delegate[] EventChain5 = OnDecoderStopped.GetInvocationList();
                foreach (MulticastDelegate d in EventChain5)
                {
                    OnDecoderStopped -= (GenericCallback)d;
                }
            }

            //asynchrnous event which is called when RTSP stream gets loaded successfully.
            //The live video display is started in this function
            OnStreamLoaded += new StreamHandler(liveStreamLoaded);

            //Asynchrnous event which is called when RTSP stream loading fails.
            OnStreamLoadFailed += new StreamHandler(liveStreamLoadingFailed);

            //Asynchrnous event which is called when RTSP stream decoder stopped	
            OnDecoderStopped += new GenericCallback(decoderStopped);
        }




        /// <summary>
        /// Both timers are only disabled, not disposed, and a null timer is skipped.
        /// </summary>
        private void stopLiveViewTimers()
        {
            if (mRTSPStreamLoadTimer != null)
            {
                mRTSPStreamLoadTimer.Enabled = false;
            }
            if (mLiveViewHealthTimer != null)
            {
                mLiveViewHealthTimer.Enabled = false;
            }
        }

        /// <summary>
        /// Draws the camera name and a timestamp onto the shown frame and returns a copy of it. The
        /// timestamp is reported through dtCurrDispTime: the current clock in live mode,
        /// CURR_DISP_TIME otherwise. Returns null when no frame buffer exists or when an exception
        /// is caught, which is logged.
        /// </summary>
        public Bitmap getCurrentDispFrame(ref DateTime dtCurrDispTime)
        {
            Bitmap tempImg = null;
            try
            {
                // The buffer is drawn on under lock(this), under which the display threads
                // replace and dispose it.
                lock (this)
                {
                    if (mBMImageBuffer != null)//having mBmImageBuffer means that we are printing even if video is NOT playing 
                    {
                        Image temp = mBMImageBuffer;

                        Graphics gTemp = Graphics.FromImage(temp);
                        if (mbPlayerMode.Equals(PelneMex.CommonLib.PlayerMode.Live))
                            dtCurrDispTime = DateTime.Now;
                        else
                            dtCurrDispTime = CURR_DISP_TIME;

                        // The name sits MEANVALUE pixels above the bottom and the time 25 pixels
                        // above it, both at the control's Left as x coordinate.
                        gTemp.DrawString(CameraName, mAlertFont, mAlertBrush, new PointF(this.Left, mBMImageBuffer.Height - MEANVALUE), mDrawFormat);
                        gTemp.DrawString(dtCurrDispTime.ToString(), mAlertFont, mAlertBrush, new PointF(this.Left, (mBMImageBuffer.Height - 25)), mDrawFormat);
                    
                        // new Bitmap(temp) makes the independent copy handed to the caller, who
                        // owns it.
                        tempImg = new Bitmap(temp);

                        // temp is the shown buffer itself, not a copy: it stays for the next redraw.
                        gTemp.Dispose();

                    }
                }
            }
            catch (Exception ex)
            {
                PelneMex.CommonLib.logError(MODULE_NAME, "getCurrentDispFrame", ex);
            }
            return tempImg;
        }



        ////@note: Before calling this method make sure you have normalized ipX and ipY points w.r.t thumbnail dimensions.
        private void setThumbnailMarkerCenterAt(int ipX, int ipY)
        {
            //set digital zoom region topleft point to the ipCenterX and ipCenterY
            Point displacement = getThumbnailClickPointDisplacement(new Point(ipX, ipY));
            // Centering is done as a relative move: the offset from the zoom centre to the mapped
            // point is added to the top-left, and setDZoomTLX and setDZoomTLY clamp the result.
            moveDZoomWindowBy(displacement.X, displacement.Y);
        }

        /// <summary>
        /// Maps a thumbnail point to control coordinates and returns its offset from the zoom
        /// rectangle's centre. X scales by this.Width and Y by iDrawAreaHeight. Example: with a
        /// width of 200, iDrawAreaHeight 150 and a 40x30 thumbnail, point (20,15) maps to (100,75).
        /// With the zoom centre at (60,50), the displacement is (40,25).
        /// </summary>
        private Point getThumbnailClickPointDisplacement(Point ipPoint)
        {
            //take the point w.r.t mImageArea and calcualte the point w.r.t thumbnail and then calculate the displacement required 
            //which is the source of the zoom out
            Point ptrDisplacement;

            float mfIvlCenterX;
            float mfIvlCenterY;

            //Get ICameraControl Interval Zoom rect Center coordinates (which is the point we have to move to ipX and ipY)
            mfIvlCenterX = mfDZoomRectTLX + (mfDZoomRectWidth / 2);
            mfIvlCenterY = mfDZoomRectTLY + (mfDZoomRectHeight / 2);

            float mfTempX = (((float)ipPoint.X * this.Width) /
                mPicThumbNail.Width);
            float mfTempY = (((float)ipPoint.Y * iDrawAreaHeight) /
                mPicThumbNail.Height);
            // calculate displacement with the center point
            ptrDisplacement = new Point((int)(mfTempX - mfIvlCenterX), (int)(mfTempY - mfIvlCenterY));

            // Both components were truncated toward zero by the int casts, so for example -2.7
            // becomes -2.
            return ptrDisplacement;
        }


        /// <summary>
        /// Clamps the zoom rectangle's left edge to 0..Width minus rectangle width. It then derives
        /// the marker's horizontal span by dividing by 5, inset by a pixel on each side. Example:
        /// Width 800, rectangle width 400, input 500 clamps to 400; the marker runs from 81 to 159.
        /// A right edge at or past the thumbnail width is pulled back to width minus 1.
        /// </summary>
        private void setDZoomTLX(float ipVal)
        {
            float mfDZMaxWidth = this.Width - mfDZoomRectWidth;
            //Set the TLX
            mfDZoomRectTLX = ipVal;
            if (mfDZoomRectTLX < 0)
                mfDZoomRectTLX = 0;
            if (mfDZoomRectTLX > mfDZMaxWidth)
                mfDZoomRectTLX = mfDZMaxWidth;

            mfThumbnailMarkTLX = (mfDZoomRectTLX / 5) + 1;
            mfThumbnailMarkBRX = ((mfDZoomRectTLX + mfDZoomRectWidth) / 5) - 1;
            //If Zoom rectangle width is so large that extreme right side corners are overlapped, change the mfThumbnailMarkBRX to last corner and extreme right.
            if (mfThumbnailMarkBRX >= mPicThumbNail.Width)
            {
                mfThumbnailMarkBRX = mPicThumbNail.Width - 1;
            }
        }

        /// <summary>
        /// Same clamping and one-fifth mapping for the top edge, bounded by this.Height. Example:
        /// Height 600, rectangle height 300, input -20 clamps to 0, giving a marker top of 1 and a
        /// bottom of 59.
        /// </summary>
        private void setDZoomTLY(float ipVal)
        {
            float mfDZMaxHeight = this.Height - mfDZoomRectHeight;
            mfDZoomRectTLY = ipVal;
            //Set the TLY
            if (mfDZoomRectTLY < 0)
                mfDZoomRectTLY = 0;
            if (mfDZoomRectTLY > mfDZMaxHeight)
                mfDZoomRectTLY = mfDZMaxHeight;

            mfThumbnailMarkTLY = (mfDZoomRectTLY / 5) + 1;
            mfThumbnailMarkBRY = ((mfDZoomRectTLY + mfDZoomRectHeight) / 5) - 1;
            if (mfThumbnailMarkBRY >= mPicThumbNail.Height)
            {
                mfThumbnailMarkBRY = mPicThumbNail.Height - 1;
            }
        }

        /// <summary>
        /// Each axis is clamped separately, so a move past one edge still slides along the other
        /// axis.
        /// </summary>
        private void moveDZoomWindowBy(float xDisp, float yDisp)
        {
            setDZoomTLX(mfDZoomRectTLX + xDisp);
            setDZoomTLY(mfDZoomRectTLY + yDisp);
        }

        /// <summary>
        /// Only acts in digital PTZ mode. The top-left is the requested centre minus half the
        /// zoomed size, clamped between 0 and the current limit. Example: Width 800 at zoom 100
        /// gives a 400-wide window; with the rectangle already that wide, centre 700 gives 500,
        /// which is above the limit of 400 and is set to 400.
        /// </summary>
        private void setDZoomCenterAt(int ipCenterX, int ipCenterY)
        {
            ////zoom value changes (increases or decreases) only when right clicked.
            ////      or
            ////Digital Zoom window top left corner points changes when either clicked point is at DZoom window center.
            if (PelneMex.CommonLib.EPtzType.Digital == PTZType)
            {
                float mfDZTLcordX = (float)ipCenterX - (convertToZoomSpaceValue(this.Width, mfDZoomValue) / 2);
                float mfDZTLcordY = (float)ipCenterY - (convertToZoomSpaceValue(this.Height, mfDZoomValue) / 2);

                float mfDZMaxWidth = this.Width - mfDZoomRectWidth;
                float mfDZMaxHeight = this.Height - mfDZoomRectHeight;

                if ((mfDZTLcordX > 0) && (mfDZTLcordX < mfDZMaxWidth))
                {
                    setDZoomTLX(mfDZTLcordX);
                }
                else if (mfDZTLcordX < 0)
                {
                    setDZoomTLX(0);
                }
                else if (mfDZTLcordX > mfDZMaxWidth)
                {
                    setDZoomTLX(mfDZMaxWidth);
                }

                if ((mfDZTLcordY > 0) && (mfDZTLcordY < mfDZMaxHeight))
                {
                    setDZoomTLY(mfDZTLcordY);
                }
                else if (mfDZTLcordY < 0)
                {
                    setDZoomTLY(0);
                }
                else if (mfDZTLcordY > mfDZMaxHeight)
                {
                    setDZoomTLY(mfDZMaxHeight);
                }

            }
        }
        /// <summary>
        /// Negative increments zoom out; setDigitalZoomValue resets the zoom at 0 or below and caps
        /// it at 500.
        /// </summary>
        public void increaseDZoom(int ipIncrement)
        {
            setDigitalZoomValue(mfDZoomValue + ipIncrement);
        }
        /// <summary>
        /// Inverse of convertToZoomSpaceValue, scaling up by (100 + factor) percent, e.g. 400 at
        /// factor 100 gives 800.
        /// </summary>
        private float convertToRealWorldValue(float ipVal, float factor)
        {
            float mfLocRet = ipVal * (100 + factor) / 100;
            return mfLocRet;
        }
        /// <summary>
        /// Divides by (100 + factor) / 100, so factor 0 keeps the size, 100 halves it and the cap
        /// of 500 gives one sixth; e.g. 800 at factor 100 gives 400.
        /// </summary>
        private float convertToZoomSpaceValue(float ipVal, float factor)
        {
            float mfLocRet = ipVal / ((100.0f + factor) / 100);
            return mfLocRet;
        }
        /// <summary>
        /// A value of 0 or less resets to a full-size window at the origin, and values above 500
        /// are capped. Otherwise the window is resized around its current centre, then clamped by
        /// setDZoomTLX and setDZoomTLY, so the centre can shift near an edge. Example: Width 800 at
        /// zoom 50 gives a width of 533.33; a centre at 400 puts the left edge at 133.33.
        /// </summary>
        private void setDigitalZoomValue(float ipDigitalZoomValue)
        {
            //Have you zoomed out fully
            if (ipDigitalZoomValue <= 0)
            {
                mfDZoomRectWidth = this.Width;
                mfDZoomRectHeight = this.Height;

                mfDZoomValue = 0;

                setDZoomTLX(0);
                setDZoomTLY(0);

                return;
            }
            else if (ipDigitalZoomValue > 500)
            {
                ipDigitalZoomValue = 500;
            }

            //Coordinates of DZoom rect should not be modified (TopLeftx + width/2 and TopLeftY + height/2)
            float mfTempX = mfDZoomRectTLX + (mfDZoomRectWidth / 2);
            float mfTempY = mfDZoomRectTLY + (mfDZoomRectHeight / 2);

            mfDZoomRectWidth = convertToZoomSpaceValue(this.Width, ipDigitalZoomValue);
            mfDZoomRectHeight = convertToZoomSpaceValue(this.Height, ipDigitalZoomValue);

            setDZoomTLX(mfTempX - (mfDZoomRectWidth / 2));
            setDZoomTLY(mfTempY - (mfDZoomRectHeight / 2));

            // The stored value is the capped one, so repeated increases past 500 stay at 500.
            mfDZoomValue = ipDigitalZoomValue;
        }

        /// <summary>
        /// Sends a request with the control's credentials and pre-authentication. It returns true
        /// only for status 200, 302 or 301, and false for any other status or caught exception,
        /// aborting the request on the exception paths. With auto-redirect off, a 301 or 302 is
        /// returned as is and counts as success. The inner finally closes any response that was
        /// received.
        /// </summary>
        private bool makeHttpRequest(string fullUrl, bool bAllowAutoRedirect, int iTimeout)
        {
            HttpWebRequest req = null;
            HttpWebResponse resp = null;
            try
            {
                req = (HttpWebRequest)WebRequest.Create(fullUrl);
                req.AllowAutoRedirect = bAllowAutoRedirect;
                req.PreAuthenticate = true;
                req.Credentials = new NetworkCredential(UserName, Password);
                req.Timeout = iTimeout;
                try
                {
                    resp = (HttpWebResponse)req.GetResponse();

                    switch (resp.StatusCode)
                    {
                        case HttpStatusCode.OK:
                        case HttpStatusCode.Found:
                        case HttpStatusCode.MovedPermanently:
                            return true;
                        default:
                            return false;
                    }

                }
                catch (WebException webex)
                {
                    // A timeout or protocol error arrives here as a WebException; its response, if
                    // any, is included in the logged text.
                    req.Abort();
                    PelneMex.CommonLib.logError(MODULE_NAME, "makeHTTPREQUEST: webex - " + webex.Response, webex);
                    req = null;
                    resp = null;
                    return false;
                }
                finally
                {
                    if (resp != null)
                    {
                        resp.Close();
                    }
                }
            }
            catch (NullReferenceException nrex)
            {
                PelneMex.CommonLib.logError(MODULE_NAME, "makeHTTPREQUEST: URL requested: " + fullUrl + "\n", nrex);
                return false;
            }
            catch (ThreadAbortException)
            {
                if (req != null)
                {
                    req.Abort();
                }
                req = null;
                resp = null;
                return false;
            }
            catch (Exception ex)
            {
                if (req != null)
                {
                    req.Abort();
                }
                PelneMex.CommonLib.logError(MODULE_NAME, "makeHTTPRequest", ex);
                return false;
            }
        }

        #region Event Handling Region

        #region Mouse Event (MouseDown, MouseUp, MoseWheel, MoveMove) Handlers Region

        /// <summary>
        /// Handles left-button drags with no modifier keys, and only when the camera is not
        /// fish-eye. On the thumbnail in digital PTZ mode the drag recentres the zoom window under
        /// the cursor. On the control itself it records the drag end for the selection rectangle.
        /// While paused in digital mode, it redraws the held frame with the rectangle over it.
        /// </summary>
        private void handleMouseMove(object sender, MouseEventArgs e)
        {
            if (FishEyeCam == 0)
            {
                if (MouseButtons.Left == e.Button && Control.ModifierKeys == 0)
                {
                    if (PelneMex.CommonLib.EPtzType.Digital == PTZType && sender.Equals(mPicThumbNail))
                    {
                        //Cursor
                        mPicThumbNail.Cursor = Cursors.SizeAll;
                        // e.X and e.Y are already thumbnail coordinates here, as
                        // setThumbnailMarkerCenterAt requires.
                        setThumbnailMarkerCenterAt(e.X, e.Y);
                    }
                    else if (sender.Equals(this))
                    {   //For drawing the D-Zoom rectangle.
                        this.Cursor = Cursors.Cross;
                        mbMouseWasDragged = true;
                        miDragEndX = e.X;
                        miDragEndY = e.Y;
                        if (PAUSE.Equals(true))
                        {
                            if (PelneMex.CommonLib.EPtzType.Digital == PTZType)
                            {
                                // The display thread swaps the buffer under lock(this), so it is
                                // drawn under the same lock.
                                lock (this)
                                {
                                    Rectangle rectSrcCopy;
                                    Rectangle rectDestCopy;
                                    rectSrcCopy = new Rectangle(0, 0, 0, 0);
                                    rectDestCopy = new Rectangle(0, 0, 0, 0);
                                    // Source and destination are only filled when zoomed. The
                                    // source maps the zoom window from control to bitmap pixels,
                                    // e.g. TLX 200 on an 800-wide control over a 1600-wide bitmap
                                    // gives X 400.
                                    if (0 < mfDZoomValue)
                                    {
                                        //set for dragging selection area for second display
                                        rectSrcCopy.X = ((int)mfDZoomRectTLX * mBMImageBuffer.Width) / this.Width;
                                        rectSrcCopy.Y = ((int)mfDZoomRectTLY * mBMImageBuffer.Height) / iDrawAreaHeight;
                                        rectSrcCopy.Width = ((int)mfDZoomRectWidth * mBMImageBuffer.Width) / this.Width;
                                        rectSrcCopy.Height = ((int)mfDZoomRectHeight * mBMImageBuffer.Height) / iDrawAreaHeight;
                                        rectDestCopy.X = 0;
                                        rectDestCopy.Y = 0;
                                        rectDestCopy.Width = this.Width;
                                        rectDestCopy.Height = iDrawAreaHeight;
                                    }
                                    mGVideoGraphics.DrawImage(mBMImageBuffer, rectDestCopy, rectSrcCopy, GraphicsUnit.Pixel);

                                        int iTLX, iTLY, iBRX, iBRY;
                                        // The corners are sorted so the rectangle is valid
                                        // whichever way the drag went; e.g. start (300,200) and
                                        // end (100,50) give top-left (100,50) and size 200x150.
                                        iTLX = (miDragStartX < miDragEndX) ? miDragStartX : miDragEndX;
                                        iTLY = (miDragStartY < miDragEndY) ? miDragStartY : miDragEndY;
                                        iBRX = (miDragStartX > miDragEndX) ? miDragStartX : miDragEndX;
                                        iBRY = (miDragStartY > miDragEndY) ? miDragStartY : miDragEndY;
                                        mGVideoGraphics.DrawRectangle(mPDragRectPen, iTLX, iTLY, iBRX - iTLX, iBRY - iTLY);

                                        //When non-Live Stream, the thumbnail should be visible.
                                        if (SHOWLIVEVIDEO.Equals(false) && mPicThumbNail != null && mGThumbnailGraphics != null)
                                        {
                                            // The thumbnail is redrawn from the full frame, and
                                            // the marker is drawn over it from the fields kept by
                                            // setDZoomTLX and setDZoomTLY.
                                            mGThumbnailGraphics.DrawImage(mBMImageBuffer, 0, 0, mPicThumbNail.Width, mPicThumbNail.Height);
                                            mGThumbnailGraphics.DrawRectangle(mPThumbnailMarkRectPen, mfThumbnailMarkTLX, mfThumbnailMarkTLY, mfThumbnailMarkBRX - mfThumbnailMarkTLX, mfThumbnailMarkBRY - mfThumbnailMarkTLY);
                                        }
                                }
                              
                            }
                        }
                    }
                }
            }
        } //member function handleMouseMove ends here
        /// <summary>
        /// Only acts in digital PTZ mode. Left click zooms in by 5 and shows the thumbnail, and
        /// right click zooms out by 5. Otherwise a wheel delta of exactly +120 or -120 zooms in or
        /// out, and any other delta is ignored.
        /// </summary>
        private void handleZoom(MouseEventArgs e)
        {
            //For same as Position feature.
            if (PelneMex.CommonLib.EPtzType.Digital == PTZType)
            {
                switch (e.Button)
                {
                    case MouseButtons.Left:
                        showThumbnail(true);
                        increaseDZoom(5);
                        break;
                    case MouseButtons.Right:
                        increaseDZoom(-5);
                        break;
                    default:
                        if (e.Delta == -120)
                        {
                            increaseDZoom(-5);
                        }
                        else if (e.Delta == 120)
                        {
                            increaseDZoom(5);
                            showThumbnail(true);
                        }
                        break;
                }
            }
        }




        #endregion //  Mouse Include Region End here
        #endregion

    }
}
