/*
 * Plays back recorded video in a user control with two cooperating threads: one fetches a block of
 * BUFFERSIZE seconds over HTTP, and the other decodes and draws those seconds at the chosen speed
 * and direction. The fetch thread builds a time-range request, scans the response for each part's
 * headers, reads Content-Length bytes per frame and files each frame into a per-second secondData
 * slot of alFetchBuffer. It then sets mbImageAvailable and pulses mOImageSync, and waits on
 * mOImageSync1 for mbFetchBufferRead. The display thread copies that list into alDisplayBuffer
 * and, on reaching a block's first second, sets mbFetchBufferRead so the next block downloads
 * while the current one plays. Key handlers drive PTZ commands through TimerPTZ, and the paint
 * handlers redraw the last frame and the digital-zoom thumbnail when playback is paused.
 */
namespace com.mivibex.Playback
{
    #region References
        using System;
        using System.IO;
        using System.Text;
        using System.Drawing;
        using System.Net;
        using System.Threading;
        using System.Windows.Forms;
        using System.Collections;
        using System.Data;
        using static PelneMex.CommonLib;
        using System.Runtime.InteropServices;
        using JaldeVan;
        using PelneMex.VideoControls;
    #endregion references

    public partial class PelreTec: UserControl
    {
        #region ThreadFunctions

        /// <summary>
        /// displaySyncVideoThread
        /// </summary>
        private void displaySyncVideoThread()
        {
            #region declarations
                // Both rectangles are reused for every frame, and both branches of the zoom check
                // rewrite all four fields before each draw, so their zero starting size never
                // reaches DrawImage.
                Rectangle dispImageRect    = new Rectangle(0, 0, 0, 0);
                Rectangle srcImageRect     = new Rectangle(0, 0, 0, 0);

                MemoryStream objMemStream    = null;
                byte[] byImageArray          = null;
                // Marks a frame whose decode or buffer swap failed; it is reset at the start of
                // each frame, so one bad frame skips only its own draw.
                bool bNullImgOccured         = false;
                // Index of the second slot in alDisplayBuffer being played; it moves forward or
                // backward by a speed-dependent step after each second.
                int iMark                    = 0;
            #endregion declarations

            #region changes
            // With image acceleration on, both handles get an initial allocation on a boxed zero;
            // each decoded frame later replaces them with handles pinning the real arrays.
            if (UseImgAccl)
            {
                gcLocalImgBytes = GCHandle.Alloc(0);
                gcbmpBytes = GCHandle.Alloc(0);
            }
            #endregion changes

            // A 5,242,880-byte (5 MiB) output area for JpegToBitmap, allocated once and reused for
            // every frame; the abort handler sets it to null, so a restarted thread allocates it
            // again.
            if (null == mDispVideoBMPBytes)
            {
                mDispVideoBMPBytes = new byte[5242880];
            }

            if(ePTZType.DIGITAL == PTZType)
            {
                showThumbnail(true);
            }
            
            // Each pass consumes one block handed over by the fetch thread; the loop ends only
            // through the ThreadAbortException handler.
            while (true)
            {
                try
                {
                    lock (mOImageSync)
                    {
                        // The flag is rechecked in a loop because Monitor.Wait can return for
                        // other pulses; the fetch thread sets mbImageAvailable and calls PulseAll
                        // on this same object.
                        while (false == mbImageAvailable)
                        {
                            setDebugText("Buffering...");
                            System.Threading.Monitor.Wait(mOImageSync);
                        }

                        #region localChanges
                        // The display thread plays a shallow copy so the fetch thread can clear
                        // and refill its own list; the fetch thread adds new secondData objects
                        // every round, so the copy shares no objects with the next fill. An empty
                        // fetch list, as left after a direction change, keeps the previous display
                        // buffer.
                        if (alFetchBuffer != null)
                        {
                            if (alFetchBuffer.Count > 0)
                            {
                                alDisplayBuffer.Clear();
                                alDisplayBuffer = ((ArrayList)alFetchBuffer.Clone());
                            }
                        }
                        // Emptied after the copy; the fetch thread clears it again before adding
                        // fresh slots.
                        alFetchBuffer.Clear();
                        #endregion localChanges

                        setDebugText("");

                        // Reset inside the lock so the next wait blocks until the fetch thread
                        // announces another block.
                        mbImageAvailable = false;
                        // Start-of-block time; it is replaced by each second's own TIME once a
                        // slot with data is reached.
                        CURR_DISP_TIME    = mdtCurrFetchTime;
                        // Forward playback starts at slot 0 and reverse at the last slot,
                        // BUFFER_MINUS1.
                        iMark             = FORWARD ? 0 : BUFFER_MINUS1;

                        // Only for the very first block: playback begins at the requested second
                        // inside it. For example, with miStartSec 3 and BUFFERSIZE 5, the first
                        // slot shown is 3.
                        if ((true == mbIsFirstFrametoDisp) && (miStartSec < BUFFERSIZE))
                        {
                            iMark = miStartSec;
                        }
                    }

                    #region singleFrame
                    // Loops over second slots until iMark leaves the range 0 to Count-1; forward
                    // steps run past the end and reverse steps drop below zero.
                    for (/*nothing*/; ((alDisplayBuffer.Count > iMark) && (iMark >= 0)); /*nothing*/)
                    {
                        // In sync mode each second needs a grant: the thread raises FIN_DISP_SEC,
                        // blocks until CANDISPSEC becomes true, then clears CANDISPSEC so the
                        // following second must wait for a new grant.
                        if (true == bSyncPlayback)
                        {
                            lock (mOSecSync)
                            {
                                FIN_DISP_SEC = true;
                                while (false == CANDISPSEC)
                                {
                                    System.Threading.Monitor.Wait(mOSecSync);
                                }
                                CANDISPSEC = false;
                            }
                        }

                        // ReSharper disable ConditionIsAlwaysTrueOrFalse
                        if (
                                (true==mbIsFirstFrametoDisp)
                                || (
                                        (0 == iMark && FORWARD==true)
                                        || (BUFFER_MINUS1 == iMark && FORWARD==false)
                                        || (true == bDirectionChanged && true == mbImageAvailable)
                                   )
                            // ReSharper restore ConditionIsAlwaysTrueOrFalse
                            )
                        {
                            // Runs on the very first frame, at the first slot of a block in the
                            // current direction, or after a direction change while a new block is
                            // pending. It sets mbFetchBufferRead and pulses mOImageSync1, which
                            // releases the fetch thread's wait so it downloads the next block
                            // while this one plays.
                            lock (mOImageSync1)
                            {
                                mbIsFirstFrametoDisp = false;
                                mbFetchBufferRead = true;
                                // Empties the fetch list and drops any pending ready flag before
                                // the fetch thread refills it; the fetch thread sets
                                // mbImageAvailable again only after the refill.
                                alFetchBuffer.Clear();
                                mbImageAvailable = false;
                                System.Threading.Monitor.PulseAll(mOImageSync1);
                            }
                        }

                        secondData objSecondData        = null;
                        // Frames in a second are indexed 0 upward; reverse playback starts at
                        // index 29 and steps down, and the loop condition skips indexes the second
                        // does not hold.
                        int iFrame                      = FORWARD ? 0 : 29;

                        objSecondData                   = (secondData) alDisplayBuffer[iMark];

                        // The fetch thread sets SECDATAPRESENT only on slots that received at
                        // least one frame; a slot without frames takes the "No Recordings found"
                        // branch.
                        if (true == objSecondData.SECDATAPRESENT)
                        {
                            CURR_DISP_TIME = objSecondData.TIME;

                            // The offset is added in ticks to the shown time only; the slot's
                            // stored TIME stays as fetched.
                            if (0 != mlNvrTimeOffset)
                            {
                                CURR_DISP_TIME = CURR_DISP_TIME.AddTicks(mlNvrTimeOffset);
                            }

                            showStatus("", false);
                            setStatusBarText((FORWARD ? DISPLAYING : REVERSE) + CURR_DISP_TIME.ToString());

                            // Lets a reverse pass clamp to frame 0 once, so frame 0 is still shown
                            // before the loop exits.
                            bool bLoopBreak = false;

                            while ((objSecondData.ImgDataCount() > iFrame) && (iFrame >= 0))
                            {
                                bNullImgOccured = false;
                                imageData imgData = null;
                                // The frame is read before iFrame advances, so the frame drawn
                                // below is the old index and iFrame already points at the next
                                // one.
                                imgData = objSecondData.getImageData(iFrame);

                                int iSpeedMultiFrame = 0;
                                // Frames skipped per step by speed: -1 and 0 show every frame, 1
                                // every second, 2 every third, 3 and 4 every fourth. For example,
                                // at speed 2 forward the frames shown are 0, 3, 6 and so on.
                                switch (CURRSPEED)
                                {
                                    case -1:
                                        iSpeedMultiFrame++;
                                        break;
                                    case 0:
                                        iSpeedMultiFrame++;
                                        break;
                                    case 1:
                                        iSpeedMultiFrame += 2;
                                        break;
                                    case 2:
                                        iSpeedMultiFrame += 3;
                                        break;
                                    case 3:
                                    case 4:
                                        iSpeedMultiFrame += 4;
                                        break;
                                }

                                if (FORWARD.Equals(true))
                                {
                                    iFrame += iSpeedMultiFrame;
                                }
                                else
                                {
                                    // Reverse trace at speed 1 from 29: frames 29, 27, … 1 are
                                    // shown; after 1, iFrame goes to -1 and is clamped to 0 once,
                                    // frame 0 is shown, and the next step to -2 ends the loop.
                                    iFrame -= iSpeedMultiFrame;
                                    if(  iFrame < 0 && bLoopBreak.Equals(false))
                                    {
                                        iFrame = 0;
                                        bLoopBreak = true;
                                    }
                                }

                                // The status is shown outside the lock: it waits for the UI
                                // thread, which takes the lock to set PAUSE.
                                while (PAUSE)
                                {
                                    // The suffix is the already-advanced iFrame, not the index of
                                    // the frame on screen.
                                    setStatusBarText(PAUSED + CURR_DISP_TIME.ToString() + "-" + iFrame);
                                    // PAUSE is tested again under the lock so a resume that
                                    // happens between the outer check and the wait is not missed;
                                    // the waiter wakes when mOSecSync is pulsed.
                                    lock (mOSecSync)
                                    {
                                        if (PAUSE)
                                            System.Threading.Monitor.Wait(mOSecSync);
                                    }
                                }
                                PAUSE = false;

                                // These are the bytes the fetch thread read for the frame,
                                // including the two bytes it reads beyond the Content-Length
                                // value.
                                byImageArray = imgData.IMAGEBYTES;

                                if (null != byImageArray)
                                {
                                    Int32 iBMPImgSize = 0;
                                    // Without a graphics surface nothing is decoded or drawn, but
                                    // the thumbnail block below still runs.
                                    if (null != mGPlaybackGraphics)
                                    {
                                        // lock(this) serializes access to mBMImageBuffer, which
                                        // replaceImageBuffer swaps out, against the draw calls
                                        // here and in the paint handlers.
                                        lock (this)
                                        {
                                            #region changes
                                            if (UseImgAccl)
                                            {
                                                // Both arrays are pinned so JpegToBitmap can read
                                                // the compressed image and write the bitmap through
                                                // raw pointers without the GC moving them.
                                                gcLocalImgBytes = GCHandle.Alloc(byImageArray, GCHandleType.Pinned);
                                                gcbmpBytes = GCHandle.Alloc(mDispVideoBMPBytes, GCHandleType.Pinned);

                                                IntPtr pLocalImgBytes = gcLocalImgBytes.AddrOfPinnedObject();
                                                IntPtr pbmpBytes = gcbmpBytes.AddrOfPinnedObject();
                                                // The call receives the control's width and height
                                                // and reports the number of bitmap bytes it wrote
                                                // through iBMPImgSize.
                                                JpegToBitmap(pLocalImgBytes, byImageArray.Length, pbmpBytes, ref iBMPImgSize, this.Width, this.Height);

                                                try
                                                {
                                                    // The stream covers only the iBMPImgSize bytes just
                                                    // written, not the whole 5 MiB area.
                                                    objMemStream = new MemoryStream(mDispVideoBMPBytes, 0, iBMPImgSize);
                                                    replaceImageBuffer(objMemStream);
                                                }
                                                catch (System.ExecutionEngineException excp)
                                                {
                                                    // The failure is logged and the frame is flagged so
                                                    // it is not drawn; the handles are freed just after
                                                    // in either case.
                                                    logError("displaySyncVideoThread - ExecutionEngineException: " + excp);
                                                    bNullImgOccured = true;
                                                }
                                                catch (System.Exception excp)
                                                {
                                                    logError("displaySyncVideoThread: " + excp + ", zerverIp: " + ZerverIP + ", camIndex: " + CamIndex);
                                                    bNullImgOccured = true;
                                                }

                                                // Unpinning after every frame lets the GC move both
                                                // arrays again; the next frame pins them afresh.
                                                gcbmpBytes.Free();
                                                gcLocalImgBytes.Free();
                                            }
                                            else
                                            {
                                                // Without acceleration the compressed bytes go
                                                // straight to replaceImageBuffer.
                                                objMemStream = new MemoryStream(byImageArray, 0, byImageArray.Length);
                                                replaceImageBuffer(objMemStream);
                                            }
                                            #endregion changes
                                        }

                                        if(false == bNullImgOccured)
                                        {
                                            #region displayBodyPanel
                                            // With digital zoom on, the zoom rectangle given in
                                            // control coordinates is scaled into bitmap
                                            // coordinates. Example: TLX 100 with a 1280-wide
                                            // bitmap on a 640-wide control gives X = 100*1280/640
                                            // = 200. The cast applies to the float field before
                                            // the multiply, so its fraction is dropped first.
                                            if (ePTZType.DIGITAL == PTZType && 0.0f < mfDZoomValue)
                                            {
                                                dispImageRect.X = (int)mfDZoomRectTLX*mBMImageBuffer.Width/this.Width;
                                                dispImageRect.Y = (int)mfDZoomRectTLY*mBMImageBuffer.Height/this.Height;
                                                dispImageRect.Width  = (int)mfDZoomRectWidth*mBMImageBuffer.Width/this.Width;
                                                dispImageRect.Height = (int)mfDZoomRectHeight*mBMImageBuffer.Height/this.Height;

                                                srcImageRect.X = 0; 
                                                srcImageRect.Y = 0;
                                                srcImageRect.Width = this.Width;
                                                srcImageRect.Height = this.Height;
                                            }
                                            else
                                            {
                                                // Without zoom the whole bitmap is the area read.
                                                dispImageRect.X = 0;
                                                dispImageRect.Y = 0;
                                                dispImageRect.Width = mBMImageBuffer.Width;
                                                dispImageRect.Height = mBMImageBuffer.Height;

                                                srcImageRect.X = 0; 
                                                srcImageRect.Y = 0;
                                                srcImageRect.Width = this.Width;
                                                srcImageRect.Height = this.Height;
                                            }
                                            lock(this)
                                            {
                                                // DrawImage takes the destination rectangle first,
                                                // so srcImageRect (the full control area) is where
                                                // the picture lands and dispImageRect is the part of
                                                // mBMImageBuffer read; a zoomed region is therefore
                                                // stretched over the whole control.
                                                mGPlaybackGraphics.DrawImage(mBMImageBuffer, srcImageRect, dispImageRect, GraphicsUnit.Pixel);
                                            }
                                            // The drag rectangle is normalized from its two
                                            // corners. Example: start (50,80) and end (20,30) give
                                            // X 20, Y 30, width 30, height 50.
                                            if (true == mbMouseWasDragged)
                                            {
                                                int iMinStartXPoint = miDragStartX < miDragEndX ? miDragStartX : miDragEndX;
                                                int iMinStartYPoint = miDragStartY < miDragEndY ? miDragStartY : miDragEndY;
                                                int iMaxEndXPoint   = miDragStartX > miDragEndX ? miDragStartX : miDragEndX;
                                                int iMaxEndYPoint   = miDragStartY > miDragEndY ? miDragStartY : miDragEndY;

                                                mGPlaybackGraphics.DrawRectangle(mPDragRectPen, iMinStartXPoint, iMinStartYPoint, iMaxEndXPoint - iMinStartXPoint, iMaxEndYPoint - iMinStartYPoint);
                                            }

                                            // Spreads SLEEP across the frames of the second: if
                                            // SLEEP were 1000 and NoOfFrames 25, each frame would
                                            // wait 40 ms.
                                            Thread.Sleep(SLEEP / objSecondData.NoOfFrames);
                                            #endregion displayBodyPanel
                                        }
                                        else
                                        {
                                            // On a failed frame the stream and buffer reference
                                            // are dropped before moving on.
                                            byImageArray = null;
                                            if (null != objMemStream)
                                            {
                                                objMemStream.Flush();
                                                objMemStream.Close();
                                                objMemStream = null;
                                            }

                                            if (UseImgAccl)
                                            {
                                                // The decode block already freed both handles, so
                                                // IsAllocated keeps a second Free from being called.
                                                if (gcbmpBytes.IsAllocated)
                                                    gcbmpBytes.Free();
                                                if (gcLocalImgBytes.IsAllocated)
                                                    gcLocalImgBytes.Free();
                                            }
                                        }
                                    }
                                    #region thumbNailPanel
                                    lock (this)
                                    {
                                        // The thumbnail only exists for digital PTZ; it shows the
                                        // whole frame scaled to the picture box plus the rectangle
                                        // marking the zoomed region.
                                        if((null != mPicThumbNail) && (null !=mGThumbnailGraphics) && (ePTZType.DIGITAL == PTZType))
                                        {
                                            mGThumbnailGraphics.DrawImage(mBMImageBuffer, 0, 0, mPicThumbNail.Width, mPicThumbNail.Height);
                                            // Width and height are the differences between the
                                            // bottom-right and top-left mark coordinates.
                                            mGThumbnailGraphics.DrawRectangle(mPThumbnailMarkRectPen, mfThumbnailMarkTLX, mfThumbnailMarkTLY, mfThumbnailMarkBRX - mfThumbnailMarkTLX, mfThumbnailMarkBRY - mfThumbnailMarkTLY);

                                        }
                                        else if((null == mPicThumbNail) || (null == mGThumbnailGraphics))
                                        {
                                            // A missing thumbnail surface is reported only for
                                            // digital PTZ; other types ignore it.
                                            if(ePTZType.DIGITAL == PTZType)
                                                showStatus(mKInvalidThmbNailFrameStr); 
                                        }
                                    }
                                    #endregion thumbNailPanel
                                }
                            }
                        }
                        else
                        {
                            // A second without frames shows this status and waits five SLEEP
                            // periods before the step to the next slot.
                            showStatus("No Recordings found", true);
                            Thread.Sleep(SLEEP*5);
                        }

                        int iSpeedMultiSecond = 0;
                        // Seconds to step per pass: speed 3 skips ahead 2 slots, speed 4 skips 3,
                        // all other speeds move 1. Example: forward at speed 4 from slot 0 visits
                        // 0, 3, 6 until iMark reaches Count.
                        switch (CURRSPEED)
                        {
                            case 3:
                                {
                                    iSpeedMultiSecond += 2;
                                    break;
                                }
                            case 4:
                                {
                                    iSpeedMultiSecond += 3;
                                    break;
                                }
                            default:
                                {
                                    iSpeedMultiSecond++;
                                    break;
                                }
                        }
                        // ReSharper disable ConditionIsAlwaysTrueOrFalse
                        iMark = (FORWARD==true) ? iMark + iSpeedMultiSecond : iMark - iSpeedMultiSecond;
                        // ReSharper restore ConditionIsAlwaysTrueOrFalse
                    }
                    #endregion singleFrame
                }                
                catch (ThreadAbortException)
                {
                    // Abort ends the thread; mDispVideoBMPBytes is set to null so a later start
                    // allocates a new output area.
                    mDispVideoBMPBytes = null;
                    byImageArray = null;
                    objMemStream = null;
                    break;
                }
                catch (System.Exception myException)
                {
                    // Any other failure is logged and the outer loop waits for the next block; the
                    // rest of the current block is not played.
                    logError("displaySyncVideoThread Point 2: " + myException);
                }
            }
        }

        /// <summary>
        /// fetchSyncVideoThread
        /// </summary>
        private void fetchSyncVideoThread()
        {
            // Header bytes are read at most 100 at a time into tempBytes and appended to
            // imageBytes, a window twice tempBytes' length used to search for the end of a part's
            // headers.
            Byte[] tempBytes = new byte[2048];
            Byte[] imageBytes = new byte[(2*tempBytes.Length)];
            String imageSizeString = null;

            HttpWebRequest myVideoRequest = null;
            HttpWebResponse myVideoResponse = null;
            Stream responseStream = null;
            String imgRequestOptions = null;
            string allHeaders = "";

            char[] stringSeparators = new char[] { '\n' ,'\r'};
            
            // Stays false after the first request, including across retries, so later requests
            // advance from the last requested time.
            bool bFirstBufferRead = true;
            String sGetCommand;
            // Timestamp of the second currently being filled; frames with a different timestamp
            // move filling to the next slot.
            DateTime dtLastTime = new DateTime();

            // Retry loop: each failed session ends in a catch, a status message and a SLEEP pause
            // before reconnecting.
            while (true)
            {
                imageSizeString = null;
                myVideoRequest = null;
                myVideoResponse = null;
                responseStream = null;
                imgRequestOptions = null;
                allHeaders = "";
                // Set when a read or parse fails; it ends the block loop after the current block
                // is handed over.
                bool bIsException = false;

                showStatus("Buffering Video...");    

                #region TRY
                try
                {
                    while (false == bIsException)
                    {
                        if (null != alFetchBuffer)
                        {
                            alFetchBuffer.Clear();
                        }

                        // Every round adds BUFFERSIZE new slots, so the display thread's copy of
                        // the previous block keeps its own objects.
                        for (int i = 0; i < BUFFERSIZE; i++)
                        {
                            secondData objNewSecondData = new secondData();
                            alFetchBuffer.Add(objNewSecondData);
                        }

                        // The server gets 1 or 0 for the downsample flag.
                        int iDownsmaple = (true == IsDownsample) ? 1 : 0;

                        if(true == bFirstBufferRead)
                        {
                            // The first buffer holds seconds 0-4 of the minute, so its seconds are counted from second 0.
                            mdtCurrFetchTime = mdtCurrFetchTime.AddSeconds(-mdtCurrFetchTime.Second);
                            // The first request is for the minute containing the start time, from
                            // second 0 to BUFFER_MINUS1.
                            sGetCommand = msUrl + "&useRLE=1";
                            sGetCommand += "&year=" + mdtCurrFetchTime.Year;
                            sGetCommand += "&month=" + mdtCurrFetchTime.Month;
                            sGetCommand += "&day=" + mdtCurrFetchTime.Day;
                            sGetCommand += "&hour=" + mdtCurrFetchTime.Hour;
                            sGetCommand += "&minute=" + mdtCurrFetchTime.Minute;
                            sGetCommand += "&startSec=0&endSec=" + BUFFER_MINUS1.ToString();
                            sGetCommand += "&downsample=" + iDownsmaple;
                            sGetCommand += "&downsampleWidth=" + DownsampleWidth;

                            //to avoid buffering the second frame again
                            bFirstBufferRead = false;
                        }
                        else
                        {
                            // Later blocks move one block length in the playback direction.
                            // Example with BUFFERSIZE 5: a block at 10:00:05 is followed by
                            // 10:00:10 forward or 10:00:00 in reverse.
                            if (false == bDirectionChanged)
                            {
                                mdtCurrFetchTime = FORWARD ? mdtCurrFetchTime.AddSeconds(BUFFERSIZE) : mdtCurrFetchTime.AddSeconds(BUFFERSIZE * -1);
                            }
                            else
                            {
                                // After a direction change the time moves two block lengths.
                                // Example with BUFFERSIZE 5 and reverse: 10:00:05 becomes
                                // 09:59:55, requesting seconds 55 to 59.
                                mdtCurrFetchTime = FORWARD ? mdtCurrFetchTime.AddSeconds(BUFFERSIZE * 2) : mdtCurrFetchTime.AddSeconds((BUFFERSIZE * -2));
                                bDirectionChanged = false;
                            }

                            // endSec comes from the end time's own Second, so a span crossing a
                            // minute boundary gives an endSec below startSec, for example start 58
                            // and end 2.
                            DateTime dtEndInterval = mdtCurrFetchTime.AddSeconds(BUFFER_MINUS1);

                            sGetCommand = msUrl + "&useRLE=1";
                            sGetCommand += "&year=" + mdtCurrFetchTime.Year;
                            sGetCommand += "&month=" + mdtCurrFetchTime.Month;
                            sGetCommand += "&day=" + mdtCurrFetchTime.Day;
                            sGetCommand += "&hour=" + mdtCurrFetchTime.Hour;
                            sGetCommand += "&minute=" + mdtCurrFetchTime.Minute;
                            sGetCommand += "&startSec=" + mdtCurrFetchTime.Second;
                            sGetCommand += "&endSec=" + dtEndInterval.Second;
                            sGetCommand += "&downsample=" + iDownsmaple;
                            sGetCommand += "&downsampleWidth=" + DownsampleWidth;
                        }
                        // The request combines a NetworkCredential with pre-authentication and a
                        // SERVERTIMEOUT timeout.
                        myVideoRequest = (HttpWebRequest)WebRequest.Create(sGetCommand);
                        myVideoRequest.PreAuthenticate = true;
                        NetworkCredential myNetworkCredential = new NetworkCredential(UserName, Password);
                        myVideoRequest.Credentials = myNetworkCredential;
                        myVideoRequest.Timeout = 1 * SERVERTIMEOUT;
                        //-----------------
                        string mycredentials = String.Format("{0}:{1}", UserName, Password);
                        // A Basic Authorization header is also added by hand: the ASCII bytes of
                        // "user:password" encoded in Base64.
                        byte[] bytes = Encoding.ASCII.GetBytes(mycredentials);
                        string base64 = Convert.ToBase64String(bytes);
                        myVideoRequest.Headers.Add("Authorization", "basic " + base64);

                        //HTTP 1.1 pipelining is a feature which has been proven to cause serious interoperability issues.
                        myVideoRequest.Pipelined = false;
                        // Pipelining and keep-alive are both off, so each block uses its own
                        // connection, which closeStreams or the direction-change branch closes.
                        myVideoRequest.KeepAlive = false; //failover optimization
                        // Blocks until the server answers or the timeout expires; failures raise a
                        // WebException handled by the status-specific catch below.
                        myVideoResponse = (HttpWebResponse)myVideoRequest.GetResponse();
                        responseStream = myVideoResponse.GetResponseStream();

                        //*** END REQUEST
                        //disable retry message
                        showStatus("",false);

                        byte[] temp = null;

                        int iTargetCount = 0;
                        secondData objSecondData = null;
                        // Slot 0 is taken up front and stamped with the request time; iTargetCount
                        // then points at the next free slot.
                        objSecondData = (secondData)alFetchBuffer[iTargetCount++];
                        objSecondData.TIME = dtLastTime = mdtCurrFetchTime;
                        bool breakWhile = false;

                        // Reads one frame per pass until a boundary with no Content-Length ends
                        // the block or the display side changes direction.
                        while ((false == breakWhile) && (false == bDirectionChanged))
                        {
                            DateTime dtCurTime = DateTime.Now;
                            int iTotalBytesRead = 0, iFoundHeader = 0, iNumberOfBytesRead = 0;
                            String stempString = null;
                            imageSizeString = null;
                            allHeaders = "";
                            int iStartOfImageData = 0, iBytesReceived = 0, iRetrycount =0;
                            // The window is cleared so bytes from the previous frame cannot match
                            // the separator search.
                            Array.Clear(imageBytes, 0, imageBytes.Length);

                            // Repeats small reads until a complete header is found; iRetrycount
                            // counts every read attempt, not only empty ones.
                            for (; ((0 == iFoundHeader) && (false == breakWhile)); iRetrycount++)
                            {
                                iStartOfImageData = iBytesReceived = iNumberOfBytesRead = 0;
                                //read few bytes
                                iNumberOfBytesRead = responseStream.Read(tempBytes, 0, 100);

                                // An empty read is retried while fewer than three attempts have
                                // been made; from the fourth attempt on, an empty read marks the
                                // session failed.
                                if (iNumberOfBytesRead <= 0)
                                {
                                    if (iRetrycount < 3)
                                        continue;
                                    else
                                    {
                                        bIsException = true;
                                        logError("Error occured in reading header, numberOfBytes: " + iNumberOfBytesRead);
                                        break;
                                    }
                                }

                                #region copyOperation
                                try
                                {
                                    // Appends the new bytes after those already collected in the
                                    // window.
                                    Array.Copy(tempBytes, 0, imageBytes, iTotalBytesRead, iNumberOfBytesRead);
                                }
                                catch (ArgumentException myException)
                                {
                                    logError("fetchSyncVideoThread - Point 7: Source" + myException + "\nImagesizestring: " + imageSizeString + "\n Headers: " + allHeaders);
                                }
                                #endregion copyOperation

                                iTotalBytesRead += iNumberOfBytesRead;
                                // Zeroing the unused tail keeps old bytes out of the ASCII text
                                // searched next.
                                Array.Clear(imageBytes, iTotalBytesRead, (imageBytes.Length - iTotalBytesRead));

                                // The whole window is decoded as ASCII, so a separator anywhere in
                                // the collected bytes is found.
                                allHeaders = new string(Encoding.ASCII.GetChars(imageBytes));
                                int iVzStrIndex = -1, iVzIndex = -1;
                                // The loop makes a single pass; its only pattern is the blank line
                                // that ends a header block.
                                for (int j = 0; (j < 1 && -1 == iVzStrIndex); j++)
                                {
                                    switch (j)
                                    {
                                        #region NORMAL_VZ_START_HEADER
                                        default:
                                        case 0:
                                            stempString = "\r\n\r\n";
                                            break;
                                        #endregion NORMAL_VZ_START_HEADER
                                    }

                                    #region indexOfOperation
                                    iVzStrIndex = allHeaders.IndexOf(stempString);
                                    iVzStrIndex = (-1 < iVzStrIndex) ? iVzStrIndex : -1;
                                    #endregion indexOfOperation
                                }

                                if (-1 < iVzStrIndex)
                                {
                                    // iVzIndex is the last byte of the separator. Example:
                                    // separator at index 80 gives iVzIndex 83 and image data
                                    // starting at 84; after 100 bytes read, 16 image bytes are
                                    // already in the window.
                                    iVzIndex = (iVzStrIndex + (stempString.Length - 1));
                                    #region changes
                                    // A header block with Content-Length starts a frame; the bytes
                                    // after the separator count as already received.
                                    if(  -1 < allHeaders.IndexOf(CONTENT_LENGTH_HEADER_PREFIX))
                                    {
                                        iFoundHeader = 1;
                                        iStartOfImageData = iVzIndex + 1; //+1 for the first read byte
                                        iBytesReceived = Math.Max(0, (iTotalBytesRead - iStartOfImageData));
                                    }
                                    else if (allHeaders.IndexOf("--theboundary\r\n\r\n") > -1)
                                    {
                                        // A boundary followed by a blank line and no
                                        // Content-Length ends the block.
                                        breakWhile = true;
                                    }
                                    #endregion changes
                                }
                                else
                                {
                                    // When the window has no room for another full tempBytes read,
                                    // its first tempBytes.Length bytes are dropped and the rest
                                    // moved to the front. Example: 2100 bytes read keep the last
                                    // 52.
                                    if((iTotalBytesRead+tempBytes.Length) >= imageBytes.Length)
                                    {
                                        #region copyOperation
                                        try
                                        {
                                            Array.Copy(imageBytes, tempBytes.Length, imageBytes, 0, (iTotalBytesRead - (tempBytes.Length)));
                                        }
                                        catch (ArgumentException myException)
                                        {
                                            logError("fetchSyncVideoThread - Point 8: Source" + myException + "\nImagesizestring: " + imageSizeString + "\n Headers: " + allHeaders);
                                        }
                                        iTotalBytesRead = (iTotalBytesRead - (tempBytes.Length));
                                        Array.Clear(imageBytes, iTotalBytesRead, (imageBytes.Length - iTotalBytesRead));
                                        #endregion copyOperation
                                    }
                                }
                            }
                            
                            #region contentLength
                            if(1 == iFoundHeader)
                            {
                                int iActualImageLength = 0, iCurrBytesReceivedLen = iBytesReceived;

                                // The Content-Length value is the text after the prefix up to the
                                // first CR or LF.
                                imageSizeString = allHeaders.Substring(allHeaders.IndexOf(CONTENT_LENGTH_HEADER_PREFIX) + CONTENT_LENGTH_HEADER_PREFIX.Length);
                                imageSizeString = imageSizeString.Substring(0,imageSizeString.IndexOfAny(stringSeparators));

                                string strInfo = "";
                                strInfo = allHeaders.Substring(allHeaders.IndexOf(PRAGMA_HEADER_PREFIX) + PRAGMA_HEADER_PREFIX.Length);
                                strInfo = strInfo.Substring(0, strInfo.IndexOfAny(stringSeparators));
                                string[] sSplitVal = splitPragmaString(strInfo);

                                try
                                {
                                    // Two more bytes than the Content-Length value are read, so
                                    // each frame array ends with those two bytes.
                                    iActualImageLength = (Int32.Parse(imageSizeString)) + 2;
                                }
                                catch (Exception myException)
                                {
                                    // A bad length fails the session; continue returns to the
                                    // frame loop's condition.
                                    bIsException = true;
                                    logError("fetchSyncVideoThread - Point 1: Source" + myException + "\nImagesizestring: " + imageSizeString + "\n Headers: " + allHeaders);
                                    continue;
                                }

                                #region contentLengthRead
                                temp = new byte[iActualImageLength];

                                //temp areas copies only the bytes received.Either completly received with some extra boundary bytes or only portion of image.
                                iBytesReceived = iCurrBytesReceivedLen;
                                #region copyOperation
                                try
                                {
                                    // Copies the image bytes already captured with the header; the
                                    // rest come straight from the stream.
                                    Array.Copy(imageBytes, iStartOfImageData, temp, 0, iBytesReceived);
                                }
                                catch (ArgumentException myException)
                                {
                                    logError("fetchSyncVideoThread - Point 9: Source" + myException + "\nImagesizestring: " + imageSizeString + "\n Headers: " + allHeaders);
                                }
                                #endregion copyOperation

                                // Stream reads may return fewer bytes than asked, so reading
                                // repeats until the array is full; a zero read means the
                                // connection ended and fails the session.
                                while (0 < iActualImageLength - iBytesReceived)
                                {
                                    iNumberOfBytesRead = responseStream.Read(temp, iBytesReceived, (iActualImageLength - iBytesReceived));
                                    iBytesReceived += iNumberOfBytesRead;

                                    if (iNumberOfBytesRead <= 0)
                                    {
                                        bIsException = true;
                                        break;
                                    }
                                }

                                if(false == bIsException)
                                {
                                    imageData objImageData = new imageData();
                                    objImageData.IMAGEBYTES = temp;

                                    #region changes
                                    if (null != sSplitVal)
                                    {
                                        objImageData.SEQUENCE = sSplitVal[0]+"-"+sSplitVal[1];
                                        objImageData.COPIES = Int32.Parse(sSplitVal[2]);
                                        DateTime dtTime;

                                        dtTime = DateTime.Parse(sSplitVal[0]);

                                        // Frames with the current timestamp join the current slot.
                                        // Slots are filled in arrival order, one per distinct
                                        // timestamp, so a second with no frames gets no slot of
                                        // its own; more distinct timestamps than BUFFERSIZE raise
                                        // ArgumentOutOfRangeException.
                                        if (dtTime.Equals(dtLastTime))
                                        {
                                            objSecondData.TIME = dtLastTime;
                                            objSecondData.SECDATAPRESENT = true;

                                            objSecondData.AddImageData(Int32.Parse(sSplitVal[1]), objImageData);
                                            objSecondData.NoOfFrames ++;
                                        }
                                        else
                                        {
                                            dtLastTime = DateTime.Parse(sSplitVal[0]);
                                            // A new timestamp moves to the next slot; the first
                                            // frame of that slot does not increment NoOfFrames.
                                            objSecondData = (secondData)alFetchBuffer[iTargetCount++];
                                            objSecondData.TIME = dtLastTime;
                                            objSecondData.SECDATAPRESENT = true;

                                            objSecondData.AddImageData(Int32.Parse(sSplitVal[1]), objImageData);
                                        }
                                    }
                                    #endregion changes
                                }
                                #endregion contentLengthRead
                            }
                            else if (null != responseStream)
                            {
                                // No header was found, so the response stream is closed.
                                responseStream.Close();
                            }
                            #endregion contentLength
                            // Yields the rest of the time slice between frames.
                            Thread.Sleep(0);
                        }
                        
                        // A direction change throws away the partly filled block and closes the
                        // connection; the display thread keeps its old buffer because this list is
                        // now empty.
                        if(bDirectionChanged)
                        {
                            alFetchBuffer.Clear();
                            responseStream.Close();
                        }

                        // Announces the block even after a direction change, which wakes the
                        // display thread's wait on mOImageSync.
                        lock (mOImageSync)
                        {
                            mbImageAvailable = true;
                            System.Threading.Monitor.PulseAll(mOImageSync);
                        }

                        //Wait until the buffer we have just fetched has been read.
                        lock (mOImageSync1)
                        {
                            // The display thread sets mbFetchBufferRead when it starts playing a
                            // block; clearing it here makes the next round wait again.
                            while (!mbFetchBufferRead)
                            {
                                System.Threading.Monitor.Wait(mOImageSync1);
                            }
                            mbFetchBufferRead = false;
                        }
                    }
                }
                catch (ArgumentOutOfRangeException myException)
                {
                    // Raised mainly when more distinct seconds arrive than slots exist; the
                    // session is closed and retried.
                    logError("fetchSyncVideoThread - Point 3: " + myException + "\nFetchBufferCount: " + alFetchBuffer.Count + "\nParameter: " + myException.ParamName);
                    closeStreams(myVideoRequest, myVideoResponse, responseStream);
                }
                catch (WebException myException)
                {
                    // Connection loss, connection failure and timeout close the session and retry
                    // after the pause below.
                    if (myException.Status == WebExceptionStatus.ConnectionClosed || myException.Status == WebExceptionStatus.ConnectFailure)
                    {
                        showStatus(myException.Status.ToString());
                        closeStreams(myVideoRequest, myVideoResponse, responseStream);
                    }
                    else if (myException.Status.Equals(WebExceptionStatus.Timeout))
                    {
                        showStatus(myException.Status.ToString());
                        closeStreams(myVideoRequest, myVideoResponse, responseStream);
                        logError("fetchVideoThread - Timeout: " + myException);
                    }
                    else if (myException.Status.Equals(WebExceptionStatus.RequestCanceled))
                    {
                        // A cancelled request ends the thread without retrying.
                        closeStreams(myVideoRequest, myVideoResponse, responseStream);
                        tempBytes = null;
                        imageBytes = null;
                        logError("fetchSyncVideoThread - RequestCanceled: " + myException);
                        break;
                    }
                    else if (myException.Status.Equals(WebExceptionStatus.ProtocolError))
                    {
                        // A protocol error, such as a rejected login, shows the server and user
                        // name and ends the thread.
                        closeStreams(myVideoRequest, myVideoResponse, responseStream);
                        showStatus("Access Denied: \n Nvr: " + ZerverIP + "\n User:" + UserName, true);
                        logError("fetchSyncVideoThread - ProtocolError: " + myException);
                        break;
                    }
                    else
                    {
                        logError("fetchSyncVideoThread - Webexception: " + myException);
                    }
                }
                catch (IOException myException)
                {
                    // I/O failures on the stream close the session and retry.
                    closeStreams(myVideoRequest, myVideoResponse, responseStream);
                    logError("fetchSyncVideoThread - IOException: " + myException);
                }
                catch (ThreadAbortException)
                {
                    // Abort closes the session, drops the buffers and ends the thread.
                    closeStreams(myVideoRequest, myVideoResponse, responseStream);
                    tempBytes = null;
                    imageBytes = null;
                    break;
                }
                catch(Exception myException)
                {
                    // Unexpected errors are logged without closing streams, and the loop retries.
                    logError("fetchSyncVideoThread - Unknown : " + myException +
                        "\nimageSizeString: " + imageSizeString +
                        myException.InnerException);
                }
                #endregion TRY
                // Reached after every handled failure that does not end the thread; since
                // bFirstBufferRead is false, the retry moves on to the next interval instead of
                // requesting the failed one again.
                showStatus("Fetch request failed. Waiting before retry attempt", true);
                Thread.Sleep(SLEEP);
            }
        }
        #endregion ThreadFunctions

        #region eventHandlers

        /// <summary>
        /// mPicThumbNail_Paint
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mPicThumbNail_Paint(object sender, PaintEventArgs e)
        {
            try
            {
                // The thumbnail is redrawn only during playback with digital PTZ, from the last
                // decoded frame.
                if ((null != mPicThumbNail) && (null != mGThumbnailGraphics) && (null!= mBMImageBuffer))
                {
                    if (false == SHOWLIVEVIDEO)
                    {
                        if(ePTZType.DIGITAL == PTZType)
                        {
                            // While paused the display thread draws nothing, so the current image
                            // is refreshed here first.
                            if (true == PAUSE)
                            {
                                refreshCurrentImage();
                            }
                            
                            // Takes the same lock as the display thread so mBMImageBuffer is not
                            // swapped during the draw.
                            lock(this)
                            {
                                mGThumbnailGraphics.DrawImage(mBMImageBuffer, 0, 0, mPicThumbNail.Width, mPicThumbNail.Height);
                                mGThumbnailGraphics.DrawRectangle(mPThumbnailMarkRectPen, mfThumbnailMarkTLX, mfThumbnailMarkTLY, mfThumbnailMarkBRX - mfThumbnailMarkTLX, mfThumbnailMarkBRY - mfThumbnailMarkTLY);
                            }
                        }
                    }
                }
            }
            catch (Exception excp)
            {
                logError("mPicThumbNail_Paint:" + excp);
            }
        }

        /// <summary>
        /// IntTimeToString
        /// </summary>
        /// <param name="piTimeVal"></param>
        /// <returns></returns>
        private String IntTimeToString(int piTimeVal)
        {
            // Pads to two digits: 7 gives "07" and 12 gives "12"; any value below 10, negatives
            // included, gets the leading zero.
            if (piTimeVal < 10)
            {
                return ("0" + piTimeVal);
            }

            return (piTimeVal.ToString());
        }

        /// <summary>
        /// ProcessCmdKey
        /// </summary>
        /// <param name="msg"></param>
        /// <param name="keyData"></param>
        /// <returns></returns>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // For these two messages, the arrow keys and the numeric-pad plus and minus keys each
            // set a PTZ command, run it once and start TimerPTZ.
            if (msg.Msg == 0x0100 || msg.Msg == 0x104)
            {
                switch (keyData)
                {
                    case Keys.Left:
                        strPTZcmd = PtzCmd.MoveLeft;
                        doPTZOperation();
                        TimerPTZ.Start();
                        break;
                    case Keys.Right:
                        strPTZcmd = PtzCmd.MoveRight;
                        doPTZOperation();
                        TimerPTZ.Start();
                        break;
                    case Keys.Up:
                        strPTZcmd = PtzCmd.MoveUp;
                        doPTZOperation();
                        TimerPTZ.Start();
                        break;
                    case Keys.Down:
                        strPTZcmd = PtzCmd.MoveDown;
                        doPTZOperation();
                        TimerPTZ.Start();
                        break;
                    case Keys.Add:
                        strPTZcmd = PtzCmd.ZoomIn;
                        doPTZOperation();
                        TimerPTZ.Start();
                        break;
                    case Keys.Subtract:
                        strPTZcmd = PtzCmd.ZoomOut;
                        doPTZOperation();
                        TimerPTZ.Start();
                        break;
                }
            }
            // The key is always passed on to the base class, so handling here does not consume it.
            return base.ProcessCmdKey(ref msg, keyData);
        }

        protected override bool ProcessKeyPreview(ref Message m)
        {
            // Messages 0x0101 and 0x105 stop TimerPTZ, ending the command that a key press
            // started.
            if (m.Msg == 0x0101 || m.Msg == 0x105)
            {
                TimerPTZ.Stop();
            }
            return base.ProcessKeyPreview(ref m);
        }

        private void PelreTec_DragDrop(Object sender, DragEventArgs e)
        {

        }

        private void handleKeyUp(Object sender, KeyEventArgs e)
        {
            // Releasing a key also stops the repeating PTZ timer.
            TimerPTZ.Stop();
        }

        private void createIsoMinArray()
        {
            // Fills fourteen entries, each a label and its minute count, so objIsoMin must have at
            // least fourteen slots.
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

        /// <summary>
        /// btnFishEye_MouseDown
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnFishEye_MouseDown(object sender, MouseEventArgs e)
        {
            // Each press cycles FishEyeCam 0 to 1 to 2 and back to 0; any other value is left
            // unchanged.
            if (0 == FishEyeCam)
            {
                FishEyeCam = 1;
            }
            else if (1 == FishEyeCam)
            {
                FishEyeCam = 2;
            }
            else if (2 == FishEyeCam)
            {
                FishEyeCam = 0;
            }
        }

        #region PelreTecEvents
        /// <summary>
        /// PelreTec_Paint
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void PelreTec_Paint(object sender, PaintEventArgs e)
        {
            try
            {
                // Only with the thumbnail hidden; a null mPicThumbNail throws here and the error
                // is logged.
                if ((false == mPicThumbNail.Visible) && (null != mBMImageBuffer))
                {
                    if (false == SHOWLIVEVIDEO)
                    {
                        if(ePTZType.DIGITAL == PTZType)
                        {
                            if (true == PAUSE)
                            {
                                // While paused in digital-PTZ playback the display thread is idle,
                                // so repainting the control refreshes the current frame.
                                refreshCurrentImage();
                            }
                        }
                    }
                }
            }
            catch (Exception excp)
            {
                logError("PelreTec_Paint: " + excp);
            }
        }
        #endregion PelreTecEvents
        #endregion eventHandlers
    }
}
