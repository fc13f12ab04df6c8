/*
 * Handles the mouse, display and playback work of the video control. Mouse-down saves a drag start
 * point. Mouse-up, together with the drag end point and the mbMouseWasDragged flag (set by
 * handlers not shown here), picks one action: zoom to a rectangle, pan or tilt, toggle the
 * thumbnail, or zoom with Ctrl. dispVideoMultiBuffThread runs as the display loop. It takes each
 * second from the container manager, copies its frames into mBMImageBuffer under lock(this), and
 * paces, pauses and steps them using the PAUSE flag and mOSecSync. The paused redraw in
 * handleMouseUp uses the same lock and zoom rectangle, so both paths show the same crop. The rest
 * covers moving along the playlist at end of file, writing BMP headers, the alert overlay, the
 * connection progress bar and toolbar mouse-leave events.
 */
namespace PelneMex.VideoControls
{
    #region NameSpaces
    using System;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Net;
    using System.Net.Sockets;
    using System.Runtime.InteropServices;
    using System.Threading;
    using System.Windows.Forms;
    using Mivibex.VxPlayListLib;


    #endregion NameSpaces

    public partial class ADMpegVideo : UserControl
    {
        #region snippets

        /// <summary>
        /// Zooms to the rectangle dragged between miDragStart and miDragEnd. In digital mode it
        /// changes the local zoom and center. In optical mode, and only for live video, it sends
        /// the rectangle to the server. The caller clears mbMouseWasDragged and raises the change
        /// event afterwards.
        /// </summary>
        private void handleZoomToFit(System.Windows.Forms.MouseEventArgs e)
        {
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            int iStartX, iStartY, iEndX, iEndY;
            // Orders the corners so start is top-left and end is bottom-right, whatever direction
            // the drag went. A drag from (300,200) to (100,50) gives start (100,50) and end
            // (300,200).
            iStartX = miDragStartX < miDragEndX ? miDragStartX : miDragEndX;
            iStartY = miDragStartY < miDragEndY ? miDragStartY : miDragEndY;
            iEndX = miDragStartX > miDragEndX ? miDragStartX : miDragEndX;
            iEndY = miDragStartY > miDragEndY ? miDragStartY : miDragEndY;

            if (CommonLib.EPtzType.Digital == PTZType)
            {
                // Clamps the corners to the control. A negative coordinate becomes 1, not 0, and
                // anything past the edge becomes the width or height.
                if (iStartX < 0) iStartX = 1;
                if (iEndX < 0) iEndX = 1;

                if (iStartX > this.Width) iStartX = this.Width;
                if (iEndX > this.Width) iEndX = this.Width;

                if (iStartY < 0) iStartY = 1;
                if (iEndY < 0) iEndY = 1;

                if (iStartY > this.Height) iStartY = this.Height;
                if (iEndY > this.Height) iEndY = this.Height;

                int xZoom, yZoom, lRectWidth, lRectHeight;

                // Zoom is the share of the control the rectangle leaves out, in percent. With a
                // 640x480 control and a 160x240 rectangle, xZoom = (480*100)/640 = 75 and yZoom =
                // (240*100)/480 = 50.
                lRectWidth = iEndX - iStartX;
                xZoom = ((this.Width - lRectWidth) * 100) / this.Width;

                lRectHeight = iEndY - iStartY;
                yZoom = ((this.Height - lRectHeight) * 100) / this.Height;

                // Treats a drag smaller than 3 pixels in both directions as no drag and returns
                // without zooming.
                if (lRectWidth < 3 && lRectHeight < 3)
                    return;

                //for now just go with the lower zoom value
                int zoomToUse = xZoom < yZoom ? xZoom : yZoom;

                // Uses the smaller of the two percentages so the whole rectangle still fits (50 in
                // the example above), capped at MEANVALUE.
                if (zoomToUse > MEANVALUE)
                    zoomToUse = MEANVALUE;

                // Midpoint of the dragged rectangle in control pixels. The half-width is an
                // integer division before the float conversion, so (100+201)/2 style halves drop
                // the fraction.
                float dMidScreenCenterPtX = iStartX + ((iEndX - iStartX) / 2);
                float dMidScreenCenterPtY = iStartY + ((iEndY - iStartY) / 2);

                // Current center of the digital zoom rectangle, in the same space that
                // setDZoomCenterAt takes.
                float dMidRectCenterPtX = mfDZoomRectTLX + mfDZoomRectWidth / 2;
                float dMidRectCenterPtY = mfDZoomRectTLY + mfDZoomRectHeight / 2;

                // Moves the zoom center by the rectangle's offset from the control's center. The
                // offset is converted with the zoom value as it was before this call, so this step
                // must stay ahead of setDigitalZoomValue.
                dMidRectCenterPtX -= convertToZoomSpaceValue(((this.Width / 2) - dMidScreenCenterPtX), mfDZoomValue);
                dMidRectCenterPtY -= convertToZoomSpaceValue(((this.Height / 2) - dMidScreenCenterPtY), mfDZoomValue);

                // The percentage is added to the current zoom, so repeated drags zoom in further.
                setDigitalZoomValue(mfDZoomValue + zoomToUse);

                setDZoomCenterAt((int)dMidRectCenterPtX, (int)dMidRectCenterPtY);
            }
            else if (CommonLib.EPtzType.Optical == PTZType)
            {
                if (mbPlayerMode.Equals(CommonLib.PlayerMode.Live))
                {
                    // The rectangle corners are sent in control pixels together with the control's
                    // frame size, and only while the player is in live mode.
                    string cmd = CommonLib.ProtocolPrefix + NvrIP + "/vz-cgi/zoomToFit?camIndex=" +
                                CamIndex + "&x1=" + iStartX + "&y1=" + iStartY +
                            "&x2=" + iEndX + "&y2=" + iEndY +
                            "&frameWidth=" + this.Width + "&frameHeight=" + this.Height;

                    makeHttpRequest(cmd, true, RESPTIMEOUT);
                }
            }

            this.Cursor = System.Windows.Forms.Cursors.Hand;
        }
        /// <summary>
        /// A left click pans in digital mode, except on the thumbnail, where it moves the marker
        /// instead. In optical live mode it moves the camera. Other buttons do nothing.
        /// </summary>
        private void handlePanTilt(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (System.Windows.Forms.MouseButtons.Left == e.Button)
            {
                if (CommonLib.EPtzType.Digital == PTZType)
                {
                    if (sender.Equals(mPicThumbNail))
                    {
                        setThumbnailMarkerCenterAt(e.X, e.Y);
                        return;
                    }

                    // Recenters the zoom rectangle so the clicked point moves to the middle of the
                    // view. This is the same offset conversion handleZoomToFit uses for its
                    // rectangle midpoint.
                    float dMidRectCenterPtX = mfDZoomRectTLX + mfDZoomRectWidth / 2;
                    float dMidRectCenterPtY = mfDZoomRectTLY + mfDZoomRectHeight / 2;

                    dMidRectCenterPtX -= convertToZoomSpaceValue(((this.Width / 2) - e.X), mfDZoomValue);
                    dMidRectCenterPtY -= convertToZoomSpaceValue(((this.Height / 2) - e.Y), mfDZoomValue);

                    setDZoomCenterAt((int)dMidRectCenterPtX, (int)dMidRectCenterPtY);
                }
                else if (CommonLib.EPtzType.Optical == PTZType)
                {
                    if (mbPlayerMode.Equals(CommonLib.PlayerMode.Live))
                    {
                        // The click position is turned into percentages of the control's size: X
                        // over width into mtilt, Y over height into mpan. A click at (320,120) on
                        // a 640x480 control gives 50 and 25.
                        int mtilt = (e.X * 100) / this.Width;
                        int mpan = (e.Y * 100) / this.Height;

                        mObjCgiCtrl.moveCamera((short)CamIndex, mtilt, mpan, (short)0);
                    }
                }
            }
        }
        /// <summary>
        /// Saves the drag start only for the left button on a non-fisheye camera. The event is
        /// passed on to MPEGVideo_MouseDown subscribers for any button.
        /// </summary>
        private void handleMouseDown(object sender, MouseEventArgs e)
        {
            if (FishEyeCam == 0 && System.Windows.Forms.MouseButtons.Left == e.Button)
            {
                miDragStartX = e.X;
                miDragStartY = e.Y;
            }
            if (MPEGVideo_MouseDown != null)
            {
                MPEGVideo_MouseDown.Invoke(this, e);
            }
        }
        /// <summary>
        /// Marks this control as selected and shows a wait cursor while the action runs. The end of
        /// the method sets the hand cursor back on the control.
        /// </summary>
        private void handleMouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            SELECTED = true;
            if (sender.Equals(mPicThumbNail))
            {

                mPicThumbNail.Cursor = Cursors.Hand;
            }
            else if (sender.Equals(this))
            {
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            }

            if (FishEyeCam == 0 || bShowLiveVideo)
            {
                // Ctrl on its own, on the control itself, zooms. A Ctrl click on the thumbnail, or
                // Ctrl with other modifiers, skips both branches.
                if ((System.Windows.Forms.Control.ModifierKeys == System.Windows.Forms.Keys.Control) && sender.Equals(this))
                {
                    handleZoom(e);
                }
                else if (System.Windows.Forms.Keys.None == System.Windows.Forms.Control.ModifierKeys)
                {
                    // With no modifier, a right click in digital mode toggles the thumbnail. The
                    // left button zooms to the dragged rectangle if there was a drag, and pans or
                    // tilts otherwise.
                    if (CommonLib.EPtzType.Digital == PTZType &&
                        System.Windows.Forms.MouseButtons.Right == e.Button
                        )
                    {
                        showThumbnail(!mPicThumbNail.Visible);
                    }
                    else if (System.Windows.Forms.MouseButtons.Left == e.Button)
                    {
                        // The flag is cleared after the zoom so the display thread stops drawing
                        // the drag rectangle and the next click is not taken as a drag.
                        if (mbMouseWasDragged)
                        {
                            handleZoomToFit(e);
                            mbMouseWasDragged = false;
                            raiseDigitalPTZChanged();
                        }
                        else
                        {
                            handlePanTilt(sender, e);
                        }
                    }
                }
                if (CommonLib.EPtzType.Digital == PTZType)
                {
                    System.Drawing.Rectangle rcSource = new Rectangle(0, 0, 0, 0);
                    System.Drawing.Rectangle rcDest = new Rectangle(0, 0, 0, 0);
                    // When paused, no frames arrive, so the current buffer is redrawn here to show
                    // a zoom or pan at once. With zero zoom both rectangles stay empty. The display
                    // thread swaps the buffer under lock(this), so it is drawn under the same lock.
                    if (PAUSE.Equals(true))
                    {
                        lock (this)
                        {
                            if (CommonLib.EPtzType.Digital == PTZType && 0 < mfDZoomValue)
                            {

                                // Maps the zoom rectangle from control pixels to buffer pixels.
                                // The cast applies to the float field before the multiplication.
                                // With TLX 100.7, a 704-wide buffer and a 352-wide control, X =
                                // 100*704/352 = 200. The height scales with iDrawAreaHeight, not
                                // with the control height.
                                rcSource.X = (int)mfDZoomRectTLX * mBMImageBuffer.Width / this.Width;
                                rcSource.Y = (int)mfDZoomRectTLY * mBMImageBuffer.Height / iDrawAreaHeight;
                                rcSource.Width = (int)mfDZoomRectWidth * mBMImageBuffer.Width / this.Width;
                                rcSource.Height = (int)mfDZoomRectHeight * mBMImageBuffer.Height / iDrawAreaHeight;

                                rcDest.X = 0;
                                rcDest.Y = 0;
                                rcDest.Width = this.Width;
                                rcDest.Height = iDrawAreaHeight;
                            }

                            mGVideoGraphics.DrawImage(mBMImageBuffer, rcDest, rcSource, GraphicsUnit.Pixel);
                            if (SHOWLIVEVIDEO.Equals(false) && mPicThumbNail != null && mGThumbnailGraphics != null && CommonLib.EPtzType.Digital == PTZType)
                            {
                                mGThumbnailGraphics.DrawImage(mBMImageBuffer, new Rectangle(0, 0, mPicThumbNail.Width, mPicThumbNail.Height));
                                mGThumbnailGraphics.DrawRectangle(mPThumbnailMarkRectPen, mfThumbnailMarkTLX, mfThumbnailMarkTLY, mfThumbnailMarkBRX - mfThumbnailMarkTLX, mfThumbnailMarkBRY - mfThumbnailMarkTLY);
                            }
                        }
                    }
                }
            }
            this.Cursor = System.Windows.Forms.Cursors.Hand;
        }
        /// <summary>
        /// Takes focus on mouse enter only when there is no parent form or the parent form already
        /// holds focus, so pointing at the video does not pull focus away from another window.
        /// </summary>
        private void handleMouseEnter(object sender, EventArgs e)
        {
            if (this.ParentForm == null || (this.ParentForm != null &&
                this.ParentForm.ContainsFocus.Equals(true)))
            {
                this.Focus();
            }
        }
        #endregion snippets
        
        private void ADMpegVideo_MouseLeave(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Wheel zoom is skipped for fisheye cameras and when the cursor's client Y is below
        /// MAX_CHECKS_FOR_STREAM_LOAD_LOCK.
        /// </summary>
        private void handleWheelScrolled(object sender, MouseEventArgs e)
        {
            if (FishEyeCam == 0)
            {
                if (PointToClient(System.Windows.Forms.Cursor.Position).Y >= MAX_CHECKS_FOR_STREAM_LOAD_LOCK)
                {
                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                    handleZoom(e);
                    this.Cursor = System.Windows.Forms.Cursors.Hand;
                }
            }
        }
        private void restartVideoThread()
        {
            stopPlayback();
        }
        /// <summary>
        /// Runs on its own thread. Every 60 seconds it sends touchLiveUID for the current mulUID,
        /// and the command is rebuilt on each pass. An abort ends the loop quietly; any other
        /// exception from the request ends the thread.
        /// </summary>
        private void touchLiveUID()
        {
            try
            {
                while (true)
                {
                    string cmd = CommonLib.ProtocolPrefix + NvrIP + "/vz-cgi/touchLiveUID?UID=" + mulUID;
                    Thread.Sleep(60000);
                    makeHttpRequest(cmd, true, RESPTIMEOUT);
                }
            }
            catch (ThreadAbortException)
            {
            }
        }
        /// <summary>
        /// The display loop. It waits until the container manager has a first image. Then it
        /// fetches one second at a time, forward or back, draws that second's frames, reports the
        /// displayed time, and starts the outer wait again after an end of file or an error.
        /// </summary>
        private void dispVideoMultiBuffThread()
        {
            MemoryStream mOTempMStream = null;
            Bitmap bmpSrc = null;


            bool bSkipRenderingForFrame = false;
            if (UseImgAccl)
            {
                gcLocalImgBytes = GCHandle.Alloc(0);
                gcbmpBytes = GCHandle.Alloc(0);
            }
            if (FishEyeCam != 0)
            {
                GCHandle.Alloc(0);
                GCHandle.Alloc(0);
            }
            int rate = 0;

            while (true)
            {
                try
                {
                    // Monitor.Wait releases mOImageSync until a producer pulses it. The while loop
                    // checks again after each wake, because the manager may still be null or
                    // without an image.
                    lock (mOImageSync)
                    {
                        while (mobjContainerMgr == null || !mobjContainerMgr.mbFirstImageAvailable)
                        {
                            setDebugText("Buffering...");
                            Monitor.Wait(mOImageSync);
                        }
                        showStatus(false);
                        setDebugText("");

                        // Display time starts from the fetch time. In reverse, rate starts at
                        // BUFFER_MINUS1 instead of 0.
                        CURR_DISP_TIME = mdtCurrFetchTime;
                        rate = (FORWARD) ? 0 : BUFFER_MINUS1;
                    }

                    // At the end of each pass rate is set to 1, 2 or 3, so this loop only ends
                    // through the end-time return or an exception.
                    while (rate >= 0)
                    {
                        if (mbIsFirstFrametoDisp)
                        {
                            mbIsFirstFrametoDisp = false;
                        }

                        // In synced playback each second waits for permission. This thread reports
                        // the second it finished, then blocks until other code sets CANDISPSEC and
                        // pulses mOSecSync. Resetting the flag means one grant lets exactly one
                        // second through.
                        if (SyncPlayback)
                        {
                            lock (mOSecSync)
                            {
                                OnFinDisplayingSec(this, CURR_DISP_TIME);
                                while (!CANDISPSEC)
                                    Monitor.Wait(mOSecSync);
                                CANDISPSEC = false;
                            }
                        }

                        secondData second = null;
                        // Forward takes the next second and reverse the previous one. Reverse then
                        // walks the frames down from index 29.
                        second = (FORWARD) ? mobjContainerMgr.getNext() : mobjContainerMgr.getPrev();
                        int imageCt = (FORWARD) ? 0 : 29; // reverse
                        if (second.SECDATAPRESENT.Equals(true))
                        {
                            showStatus("", false);
                            CURR_DISP_TIME = second.TIME;
                            // mlVZTimeOffset shifts the displayed time by that many ticks. 0
                            // leaves it unchanged.
                            if (mlVZTimeOffset != 0)
                            {
                                CURR_DISP_TIME = CURR_DISP_TIME.AddTicks(mlVZTimeOffset);
                            }
                            // Playback stops when an end time is set, the displayed time passes
                            // it, and a PbThread_End handler is attached. The handler runs on this
                            // thread and the method then returns, which ends the thread.
                            if (mbEndTimeSet.Equals(true) && 
                                DateTime.Compare(CURR_DISP_TIME, mdtEndTime) > 0 &&
                                PbThread_End != null)
                            {
                                mbEndTimeReached = true;
                                PbThread_End();
                                return;
                            }

                            string statusText = (FORWARD) ? DISPLAYING : REVERSE;
                            // Years up to 1900 are treated as a duration counted from DateTime's
                            // default value. A time of day 2, 02:05:03 shows as " 26:05:03",
                            // because TotalHours counts past 24.
                            if (CURR_DISP_TIME.Year > 1900)
                            {
                                statusText += CURR_DISP_TIME.ToString();
                            }
                            else
                            {
                                TimeSpan diff = CURR_DISP_TIME - new DateTime();
                                string time = string.Format(" {0:d2}:{1:d2}:{2:d2}", (int)diff.TotalHours, diff.Minutes, diff.Seconds);
                                statusText += time;
                            }

                            setStatusBarText(statusText);
                            bool firstPass = false;
                            // Loops while the frame index is inside the second's frame list.
                            // Forward stops once the index reaches the count, reverse once it goes
                            // below 0.
                            while (second.ImgDataCount() > imageCt && imageCt >= 0)
                            {
                                bSkipRenderingForFrame = false;
                                imageData imgObject = null;
                                imgObject = second.getImageData(imageCt);
                                // A single-frame step request is used up by setting PAUSE, so this
                                // frame halts at the pause wait below.
                                if (ShowNextFrame.Equals(true))
                                {
                                    PAUSE = true;
                                    ShowNextFrame = false;
                                }

                                if (imgObject != null)
                                {
                                    bmpSrc = imgObject.IMAGEBMP;
                                }
                                else
                                {
                                    bmpSrc = null;
                                }
                                if (bmpSrc != null)
                                {
                                    firstPass = true;
                                    // The thread waits on mOSecSync while PAUSE is set.
                                    // Whatever clears PAUSE has to pulse mOSecSync, or this
                                    // thread stays blocked. The status is shown outside the lock:
                                    // it waits for the UI thread, which takes the lock to set PAUSE.
                                    while (PAUSE)
                                    {
                                        setStatusBarText(PAUSED + CURR_DISP_TIME.ToString() + "-" + imageCt.ToString());
                                        lock (mOSecSync)
                                        {
                                            if (PAUSE)
                                                Monitor.Wait(mOSecSync);
                                        }
                                    }

                                    if (mGVideoGraphics != null)
                                    {
                                        // The old buffer is disposed and the frame copied into a
                                        // new Bitmap under lock(this). The paused redraw and the
                                        // thumbnail drawing never see a disposed buffer, and the
                                        // buffer does not depend on the frame object's lifetime.
                                        lock (this)
                                        {
                                            try
                                            {
                                                if (mBMImageBuffer != null)
                                                {
                                                    mBMImageBuffer.Dispose();
                                                }
                                                mBMImageBuffer = new Bitmap(bmpSrc);

                                            }
                                            catch (System.ExecutionEngineException ExEngineEx)
                                            {
                                                // A failed copy is logged and marks the frame as
                                                // skipped, so the drawing below does not use a
                                                // buffer that may be missing.
                                                CommonLib.logError(MODULE_NAME, THREAD_NAME_FOR_PLAYBACK_DISPLAY, ExEngineEx);
                                                bSkipRenderingForFrame = true;
                                            }
                                            catch (Exception ex)
                                            {
                                                CommonLib.logError(MODULE_NAME, "dispVideoMultiBuffThread: Point 1:  NvrIP: " + NvrIP + ", camIndex: " + CamIndex, ex);
                                                bSkipRenderingForFrame = true;
                                            }
                                        }
                                        bool bBoolFalse = false;
                                        if (bBoolFalse.Equals(bSkipRenderingForFrame))
                                        {
                                            // When zoomed, the source is the zoom rectangle scaled
                                            // to buffer pixels, as in the paused redraw in
                                            // handleMouseUp, and the decoder's ResizeImage is
                                            // turned off. Without zoom the whole buffer is
                                            // stretched to the draw area and ResizeImage is on.
                                            // Both writes happen under the decoder's mLocker.
                                            if (CommonLib.EPtzType.Digital == PTZType && 0 < mfDZoomValue)
                                            {
                                                mSrcRect.X = (int)mfDZoomRectTLX * mBMImageBuffer.Width / this.Width;
                                                mSrcRect.Y = (int)mfDZoomRectTLY * mBMImageBuffer.Height / iDrawAreaHeight;
                                                mSrcRect.Width = (int)mfDZoomRectWidth * mBMImageBuffer.Width / this.Width;
                                                mSrcRect.Height = (int)mfDZoomRectHeight * mBMImageBuffer.Height / iDrawAreaHeight;

                                                mDestRect.X = 0;
                                                mDestRect.Y = 0;
                                                mDestRect.Width = this.Width;
                                                mDestRect.Height = iDrawAreaHeight;

                                                lock (veMpeg4DecoderCtrl1.mLocker)
                                                {
                                                    veMpeg4DecoderCtrl1.ResizeImage = false;
                                                }
                                            }
                                            else
                                            {
                                                mSrcRect.X = 0;
                                                mSrcRect.Y = 0;
                                                mSrcRect.Width = mBMImageBuffer.Width;
                                                mSrcRect.Height = mBMImageBuffer.Height;

                                                mDestRect.X = 0;
                                                mDestRect.Y = 0;
                                                mDestRect.Width = this.Width;
                                                mDestRect.Height = iDrawAreaHeight;

                                                lock (veMpeg4DecoderCtrl1.mLocker)
                                                {
                                                    veMpeg4DecoderCtrl1.ResizeImage = true;
                                                }
                                            }

                                            ///Draw the image from the buffer on to the graphics stream
                                            lock (this)
                                            {
                                                // Draws the frame and then the alert text under
                                                // lock(this), so a buffer swap cannot happen halfway
                                                // through.
                                                mGVideoGraphics.DrawImage(mBMImageBuffer, mDestRect, mSrcRect, GraphicsUnit.Pixel);
                                                if (mAlertTextVisible == true)
                                                {
                                                    mGVideoGraphics.DrawString(mAlertText,
                                                                            mAlertFont,
                                                                            mAlertBrush,
                                                                            mAlertRect,
                                                                            mDrawFormat);
                                                }
                                            }
                                            // While a drag is in progress, its rectangle is drawn
                                            // over every frame, with the corners ordered the same
                                            // way as in handleZoomToFit.
                                            if (mbMouseWasDragged)
                                            {
                                                int iStX, iStY, iEdX, iEdY;
                                                iStX = miDragStartX < miDragEndX ? miDragStartX : miDragEndX;
                                                iStY = miDragStartY < miDragEndY ? miDragStartY : miDragEndY;
                                                iEdX = miDragStartX > miDragEndX ? miDragStartX : miDragEndX;
                                                iEdY = miDragStartY > miDragEndY ? miDragStartY : miDragEndY;
                                                mGVideoGraphics.DrawRectangle(mPDragRectPen, iStX, iStY, iEdX - iStX, iEdY - iStY);
                                            }
                                            // Paces the frames by spreading SLEEP evenly over the
                                            // second's frame count. A SLEEP of 1000 with 25 frames
                                            // sleeps 40 ms per frame. A count of 0 throws
                                            // DivideByZeroException, which the outer catch logs.
                                            System.Threading.Thread.Sleep(SLEEP / second.NoOfFrames);
                                        }
                                        else
                                        {
                                            // On a skipped frame, the local bitmap reference is
                                            // dropped and the temporary stream and any allocated
                                            // GC handles are released.
                                            bmpSrc = null;
                                            if (mOTempMStream != null)
                                            {
                                                mOTempMStream.Flush();
                                                mOTempMStream.Close();
                                                mOTempMStream = null;
                                            }

                                            if (gcbmpBytes.IsAllocated)
                                                gcbmpBytes.Free();
                                            if (gcLocalImgBytes.IsAllocated)
                                                gcLocalImgBytes.Free();
                                        }
                                    }

                                    lock (this)
                                    {
                                        // The thumbnail shows the whole frame scaled down, with
                                        // the marker rectangle over it, only for digital PTZ
                                        // outside live view. If the thumbnail or its graphics is
                                        // missing in digital mode, an error status is shown
                                        // instead, and this repeats on every frame.
                                        if (SHOWLIVEVIDEO.Equals(false) && mPicThumbNail != null && mGThumbnailGraphics != null && CommonLib.EPtzType.Digital == PTZType)
                                        {
                                            mGThumbnailGraphics.DrawImage(mBMImageBuffer, new Rectangle(0, 0, mPicThumbNail.Width, mPicThumbNail.Height));
                                            mGThumbnailGraphics.DrawRectangle(mPThumbnailMarkRectPen,
                                                                              mfThumbnailMarkTLX,
                                                                              mfThumbnailMarkTLY,
                                                                              mfThumbnailMarkBRX - mfThumbnailMarkTLX,
                                                                              mfThumbnailMarkBRY - mfThumbnailMarkTLY);
                                        }
                                        else if (mPicThumbNail == null || mGThumbnailGraphics == null)
                                        {
                                            if (CommonLib.EPtzType.Digital == PTZType)
                                            {
                                                showStatus(mKInvalidThmbNailFrameStr);
                                            }
                                        }
                                    }
                                }

                                // Maps speed to a frame stride. -1 gives 1 (0 incremented), 1
                                // gives 2, 2 gives 3, 3 and 4 give 4, and any other value, 0
                                // included, gives 1. Higher speeds skip frames inside the second.
                                int speedJump = 0;
                                switch (CURRSPEED)
                                {
                                    case -1: speedJump++;
                                        break;
                                    default:
                                        speedJump = 1;
                                        break;
                                    case 1: speedJump = 2;
                                        break;
                                    case 2: speedJump = 3;
                                        break;
                                    case 3:
                                    case 4:
                                        speedJump = 4;
                                        break;
                                }

                                if (FORWARD.Equals(true))
                                {
                                    imageCt += speedJump;
                                }
                                else
                                {
                                    imageCt -= speedJump;
                                    // In reverse, if the stride jumps below 0 before any frame of
                                    // this second was drawn, the index is clamped to 0 so the
                                    // first frame still gets one try. From 2 with a stride of 3,
                                    // the index becomes 0 instead of -1.
                                    if (imageCt < 0 && firstPass.Equals(false))
                                    {
                                        imageCt = 0;
                                        firstPass = true;
                                    }
                                }
                            }
                        }
                        else if (second.TIME.Year > 1900)
                        {
                            // A second with no data but a real time reports a missing recording
                            // and waits 150 ms before fetching the next second. A second with
                            // neither data nor a real time goes straight on.
                            CURR_DISP_TIME = second.TIME;
                            if (mlVZTimeOffset != 0)
                            {
                                CURR_DISP_TIME = CURR_DISP_TIME.AddTicks(mlVZTimeOffset);
                            }
                            showStatus("No Recordings found for second: " + CURR_DISP_TIME, true);
                            setStatusBarText("Searching for video...");
                            System.Threading.Thread.Sleep(150);
                        }

                        // Without sync, the finished second is reported only when
                        // bRaiseEventDispSec is set. Synced playback already reported it before
                        // waiting.
                        if (SyncPlayback.Equals(false) && bRaiseEventDispSec)
                        {
                            OnFinDisplayingSec(this, CURR_DISP_TIME);
                        }
                        // Single-second mode pauses once the second it released has been shown.
                        if (ShowNextSecond.Equals(true))
                        {
                            PAUSE = true;
                            ShowNextSecond = false;
                        }

                        // Rate is reset every pass. Speed 3 gives 2, speed 4 gives 3, and anything
                        // else gives 1. The value is never negative, so the inner loop keeps
                        // going.
                        rate = 0;
                        switch (CURRSPEED)
                        {
                            case 3: rate += 2;
                                break;
                            case 4: rate += 3;
                                break;
                            default:
                                rate += 1;
                                break;
                        }
                    }
                }
                catch (ThreadAbortException)
                {
                    // An abort clears the stream and byte references and breaks out of the outer
                    // loop, ending the display method.
                    mOTempMStream = null;
                    mDispVideoBMPBytes = null;
                    break;
                }
                catch(EndOfFileReachedException)
                {
                    // End of file moves to the next or previous playlist track, or stops playback.
                    // Passing true keeps the "No Recordings" status from showing. The outer loop
                    // then waits for a first image again.
                    processEndOfFile(true);
                }
                catch(Exception ex)
                {
                    // Any other error is logged and the outer loop starts over. The display time
                    // is reset to the current fetch time.
                    CommonLib.logError(MODULE_NAME, "dispVideoMultiBuffThread Point 2", ex);
                }
            }
        }
        /// <summary>
        /// Picks what comes after the current file runs out. Outside playlist mode, a non-empty
        /// playlist is enough to try the next or previous track. In playlist mode, the next or
        /// previous position must be 0 or greater. When no track is taken, playback stops. Errors
        /// are logged, not thrown.
        /// </summary>
        private void processEndOfFile(bool endOfFileReached)
        {
            try
            {

                if (!mbPlayerMode.Equals(CommonLib.PlayerMode.FromPlaylist))
                {
                    // The chosen track's start time becomes both the fetch time and the file time
                    // before the track is played, so fetching starts at the beginning of the new
                    // track.
                    if (FORWARD == true && mPlayList != null)
                    {
                        if (mPlayList.Count > 0 || mPlayList.GetNextTrackPos() >= 0)
                        {
                            VxPlayListItem vxItem = (VxPlayListItem)mPlayList.GetNextTrack();
                            // A null track returns without stopping playback or showing a status.
                            if (vxItem == null)
                                return;
                            mdtCurrFetchTime = vxItem.TrackStartTime;
                            mdtFileTime = mdtCurrFetchTime;
                            mPlayList.PlayNextTrack();
                            return;
                        }
                    }

                    if (FORWARD.Equals(false) && mPlayList != null)
                    {
                        if (mPlayList.Count > 0 || mPlayList.GetPreviousTrackPos() >= 0)
                        {
                            VxPlayListItem vxItem = (VxPlayListItem)mPlayList.GetPreviousTrack();
                            if (vxItem == null)
                                return;
                            mdtCurrFetchTime = vxItem.TrackStartTime;
                            mdtFileTime = mdtCurrFetchTime;
                            mPlayList.PlayPreviousTrack();
                            return;
                        }
                    }

                    // No track in the current direction, or no playlist: playback stops. The
                    // status message is shown only when the caller did not reach a real end of
                    // file.
                    stopPlayback();
                    if (endOfFileReached == false)
                    {
                        this.showStatus("No Recordings found for " + mdtCurrFetchTime.ToString());
                        CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "processEndOfFile", "showStatus - No Recordings found");
                    }
                    return;
                }
                else
                {
                    // In playlist mode a null track does nothing. Playback stops only when there
                    // is no next or previous position.
                    if (FORWARD == true && mPlayList != null && mPlayList.GetNextTrackPos() >= 0)
                    {
                        VxPlayListItem vxItem = (VxPlayListItem)mPlayList.GetNextTrack();
                        if (vxItem != null)
                        {
                            mdtCurrFetchTime = vxItem.TrackStartTime;
                            mdtFileTime = mdtCurrFetchTime;
                            mPlayList.PlayNextTrack();
                        }
                    }
                    else if (FORWARD.Equals(false) && mPlayList != null && mPlayList.GetPreviousTrackPos() >= 0)
                    {
                        VxPlayListItem vxItem = (VxPlayListItem)mPlayList.GetPreviousTrack();
                        if (vxItem != null)
                        {
                            mdtCurrFetchTime = vxItem.TrackStartTime;
                            mdtFileTime = mdtCurrFetchTime;                            
                            mPlayList.PlayPreviousTrack();
                        }
                    }
                    else
                    {
                        stopPlayback();
                        if (endOfFileReached == false)
                        {
                            this.showStatus("No Recordings found for " + mdtCurrFetchTime.ToString());
                        }
                    }
                }
            }
            catch (Exception e)
            {
                CommonLib.logError(MODULE_NAME, "processEndOfFile", e);   
            }

        }
        /// <summary>
        /// Encodes the image as a BMP in memory and returns the whole file, headers included.
        /// </summary>
        internal byte[] imageToByteArray(System.Drawing.Image imageIn)
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            imageIn.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp);
            return ms.ToArray();
        }
        /// <summary>
        /// Writes a BMP file header and then data into ms. data must start with the 40-byte info
        /// header, because bfOffBits of 54 is the 14-byte file header plus that 40. ms stays open
        /// and positioned after the data for the caller.
        /// </summary>
        internal void RebuildBitmap(byte[] data, int biSize, System.IO.MemoryStream ms)
        {
            BITMAPFILEHEADER bmfh;
            bmfh = new BITMAPFILEHEADER();

            bmfh.bfType = BMP_MAGIC_COOKIE;
            bmfh.bfReserved1 = 0;
            bmfh.bfReserved2 = 0;
            // bfSize is BMPFILE_HEADERLEN plus biSize, so biSize has to cover everything in data.
            bmfh.bfOffBits = 54;
            bmfh.bfSize = BMPFILE_HEADERLEN + biSize;

            // BinaryWriter writes little-endian, as BMP needs. Each field takes the width of its
            // declared type in BITMAPFILEHEADER, so those types decide the header layout.
            BinaryWriter bw = new BinaryWriter(ms);

            bw.Write(bmfh.bfType);
            bw.Write(bmfh.bfSize);
            bw.Write(bmfh.bfReserved1);
            bw.Write(bmfh.bfReserved2);
            bw.Write(bmfh.bfOffBits);
            bw.Write(data);
        }
        /// <summary>
        /// Writes the same header and pixel block as RebuildBitmap to a file. FileMode.Create
        /// replaces any existing file with that name.
        /// </summary>
        internal void ExportSerializedBitmap(byte[] bitmap, int biSize, string dstFileName)
        {
            BITMAPFILEHEADER bmfh;
            bmfh = new BITMAPFILEHEADER();
            bmfh.bfType = BMP_MAGIC_COOKIE;
            bmfh.bfSize = BMPFILE_HEADERLEN + biSize;
            bmfh.bfReserved1 = 0;
            bmfh.bfReserved2 = 0;
            bmfh.bfOffBits = 54;

            FileStream ser = new System.IO.FileStream(dstFileName, System.IO.FileMode.Create);
            BinaryWriter writer = new System.IO.BinaryWriter(ser);

            //Write to file
            writer.Write(bmfh.bfType);
            writer.Write(bmfh.bfSize);
            writer.Write(bmfh.bfReserved1);
            writer.Write(bmfh.bfReserved2);
            writer.Write(bmfh.bfOffBits);
            writer.Write(bitmap);
            // Closing the writer also closes the FileStream beneath it, which flushes the bytes to
            // the file.
            writer.Close();
            ser.Close();
        }

        #region Alert Text
        /// <summary>
        /// The alert fields are read by the display thread on each frame, so these setters take
        /// effect on the next frame drawn.
        /// </summary>
        public void setAlertTextVisible(bool isVisible)
        {
            mAlertTextVisible = isVisible;
        }
        public void setAlertText(string alertTxt)
        {
            mAlertText = alertTxt;
        }
        public void setAlertFont(Font alertFont)
        {
            mAlertFont = alertFont;
        }
        /// <summary>
        /// The color is only used through the brush, so a new brush is made for each color change.
        /// </summary>
        public void setAlertTextColor(Color alertTxtColor)
        {
            mAlertColor = alertTxtColor;
            mAlertBrush = new SolidBrush(mAlertColor);
        }
        /// <summary>
        /// Sets the overlay defaults: red Arial 14, text "ALERT", hidden. The rectangle starts at
        /// the control's Left and Top+MEANVALUE and has the control's size at the time of the call.
        /// </summary>
        public void initAlertParams()
        {
            mAlertColor = Color.Red;
            mDrawFormat = new StringFormat();
            mDrawFormat.FormatFlags = StringFormatFlags.FitBlackBox;
            mStartLoc = new Point(this.Left, this.Top + MEANVALUE);
            mRectSize = new Size(this.Width, this.Height);
            mAlertFont = new Font("Arial", 14); ;
            mAlertBrush = new SolidBrush(mAlertColor);
            mAlertRect = new Rectangle(mStartLoc, mRectSize);
            mAlertText = "ALERT";
            mAlertTextVisible = false;
        }
        #endregion Alert Text

        
        /// <summary>
        /// Releases the parts of an HTTP exchange, skipping any that are null. The request is
        /// aborted first, then the response stream is flushed and closed, then the response itself.
        /// </summary>
        internal void closeStreams(WebRequest webReq, HttpWebResponse webResp, Stream streamResp)
        {
            try
            {
                if (webReq != null)
                {
                    try
                    {
                        // The abort has its own try, so a failure there is logged and the streams
                        // are still closed.
                        webReq.Abort();
                    }
                    catch (Exception ex)
                    {
                        CommonLib.logError(MODULE_NAME, "closeStreams: webReq", ex);
                    }
                }
                if (streamResp != null)
                {
                    streamResp.Flush();
                    streamResp.Close();
                }
                if (webResp != null)
                {
                    webResp.Close();
                }

            }
            catch (Exception e)
            {
                CommonLib.logError(MODULE_NAME, "closeStreams", e);
            }
        }
        
        /// <summary>
        /// Runs on its own thread and has the UI thread cycle the bar in steps of 5, going back to 0
        /// at 95, so Value never goes past 100. It ends when the flag is cleared or the thread is aborted.
        /// </summary>
        private void connectionProgressUpdate()
        {            
            // The bar belongs to the UI thread, so it is set there, as showStatus does, without
            // waiting. The control is asked, not the bar: the hidden bar may have no window, and
            // Mono then answers false for it.
            Action<MethodInvoker> onUiThread = delegate(MethodInvoker set)
            {
                if (this.InvokeRequired)
                    this.BeginInvoke(set);
                else
                    set();
            };
            onUiThread(delegate
            {
                mPBConnectionProgress.Value = 0;
                mPBConnectionProgress.BringToFront();
            });
            try
            {
                while (mbShowProgressUpdate.Equals(true))
                {                
                    onUiThread(delegate
                    {
                        if (95 <= mPBConnectionProgress.Value)
                        {
                            mPBConnectionProgress.Value = 0;
                        }
                        mPBConnectionProgress.Value += 5;
                    });
                    // Each 5-step advance comes one PTZINTERVAL after the last, so a full 0-to-100
                    // cycle takes 20 intervals.
                    Thread.Sleep(PTZINTERVAL);
                }
            }
            finally
            {
                // The bar is put away also when stopConnectionProgressThread aborts this thread.
                onUiThread(delegate
                {
                    mPBConnectionProgress.Visible = false;
                    mPBConnectionProgress.Enabled = false;
                    mPBConnectionProgress.SendToBack();
                });
            }
        }
        /// <summary>
        /// The flag is set before the thread starts, so its loop runs from the start.
        /// </summary>
        private void startConnectionProgressThread()
        {
            mbShowProgressUpdate = true;
            mTConnectProgressThread = new System.Threading.Thread(new ThreadStart(connectionProgressUpdate));
            mTConnectProgressThread.Start();
        }
        /// <summary>
        /// Must follow startConnectionProgressThread, which creates the thread object. The flag is
        /// cleared before the abort, and the thread's finally block hides the bar either way.
        /// </summary>
        private void stopConnectionProgressThread()
        {
            mbShowProgressUpdate = false;
            mTConnectProgressThread.Abort();
        }
        /// <summary>
        /// Shows a modal warning box with the title "Playback Control" and blocks the calling
        /// thread until it is closed.
        /// </summary>
        internal static void showError(string sMessage)
        {

            MessageBox.Show(sMessage, "Playback Control", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            
        }
        /// <summary>
        /// Each character of delimStr is its own delimiter, and empty entries are kept. "a,,b;c"
        /// with ",;" gives "a", "", "b", "c".
        /// </summary>
        private string[] splitString(String parentString, string delimStr)
        {
            string[] strArray = null;
            char[] seStrMarker = delimStr.ToCharArray();
            strArray = parentString.Split(seStrMarker);
            return strArray;
        }

        #region ToolBar Event handlers
        /// <summary>
        /// A click on the status label selects the control and is passed on with the control as
        /// sender, the same as a click on the video.
        /// </summary>
        private void mLblStatus_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            SELECTED = true;
            if (MPEGVideo_MouseDown != null)
            {
                MPEGVideo_MouseDown.Invoke(this, e);
            }
        }
        /// <summary>
        /// Raises MPEGVideo_MouseLeave only when the cursor is really outside the control. Moving
        /// from the toolbar onto the video is not reported. A point on the left or top edge (X or Y
        /// of 0) counts as outside, as does X equal to the width.
        /// </summary>
        private void panelToolBar_MouseLeave(object sender, System.EventArgs e)
        {
            Point screenPoint = this.PointToClient(System.Windows.Forms.Cursor.Position);
            if (screenPoint.X >= this.Width || screenPoint.X <= 0 ||
                screenPoint.Y >= this.Height || screenPoint.Y <= 0)
            {
                if (MPEGVideo_MouseLeave != null)
                {
                    MPEGVideo_MouseLeave(sender, e);
                }
            }

        }

        /// <summary>
        /// Each toolbar child passes its leave event to the shared bounds check, so moving between
        /// children inside the control raises nothing.
        /// </summary>
        private void dtTimePickStartDate_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void cmbHour_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void cmbMin_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnSearch_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }
        private void btnLiveVideo_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnSync_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnPlay_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnPause_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnStop_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnReverse_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnForward_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void cmbSpeed_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnViewSnapShots_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnToggle_MouseLeave(object sender, EventArgs e)
        {
            panelToolBar_MouseLeave(sender, e);
        }

        private void btnGo_MouseLeave(object sender, EventArgs e)
        {
        }

        private void btnFullScreen_MouseLeave(object sender, EventArgs e)
        {
        }

        private void btnCameraControl_MouseLeave(object sender, EventArgs e)
        {
        }

        private void btnMoveRight_MouseLeave(object sender, EventArgs e)
        {
        }

        private void btnMoveLeft_MouseLeave(object sender, EventArgs e)
        {
        }

        private void btnMoveDown_MouseLeave(object sender, EventArgs e)
        {
        }

        private void btnMoveUp_MouseLeave(object sender, EventArgs e)
        {
        }

        private void btnZoomIn_MouseLeave(object sender, EventArgs e)
        {
        }

        private void btnZoomOut_MouseLeave(object sender, EventArgs e)
        {
        }

        #endregion ToolBar Event handlers
    }


}
