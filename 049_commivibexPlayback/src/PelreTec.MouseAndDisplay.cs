/*
 * Handles mouse input on the playback surface and runs the display loop that turns buffered
 * per-second image data into painted frames. The mouse-up, enter, leave and wheel handlers pick
 * zoom, zoom-to-fit, pan/tilt or a thumbnail toggle from the modifier keys, the button and the PTZ
 * type, and repaint a paused frame under digital zoom. dispVideoMultiBuffThread waits on
 * mOImageSync until the container manager has a first image, then walks seconds forward or
 * backward. It decodes each frame into mBMImageBuffer, optionally runs it through the LS_ fisheye
 * calls, and draws it with the digital-zoom crop. Drawing into mGPlaybackGraphics and
 * mGThumbnailGraphics happens under lock(this), the same lock that resizeComponents and logError
 * take.
 */
using System;
using System.Net;
using System.IO;
using System.Threading;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using PelneMex.VideoControls;

namespace com.mivibex.Playback
{
	/// <summary>
	/// Summary description for PelreTec.
	/// This is the primary user control which will be 
	/// embedded into the web browser (IE)
	/// This will be a video surface, and will provide all the 
	/// functionalities related to playback of video, such as
	/// fetching previous images from the timestamp specified,
	/// changing playback speeds, zooming in selected area, etc.
	/// </summary>
	public partial class PelreTec : System.Windows.Forms.UserControl
	{
		#region Event Handlers

		/// <summary>
		/// Marks the control selected and sets a cursor for the source, then dispatches. A fisheye
		/// camera outside live view stops here. Ctrl on the control zooms. With no modifier, a
		/// right click under digital PTZ toggles the thumbnail, and a left click either zooms to
		/// the dragged rectangle or pans/tilts. Afterwards, when paused under digital PTZ, the held
		/// frame is repainted so the new zoom shows without waiting for the display thread.
		/// </summary>
		private void handleMouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			SELECTED = true;
			if (sender.Equals(mPicThumbNail))
			{
				mPicThumbNail.Cursor = System.Windows.Forms.Cursors.Hand;
			}
			else if (sender.Equals(this))
			{
				this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
			}
			if (FishEyeCam != 0 && bShowLiveVideo == false)
			{
				this.Cursor = System.Windows.Forms.Cursors.Hand;
				return;
			}
			// ModifierKeys must equal Control exactly, so Ctrl+Shift or any other combination
			// matches neither branch and triggers no action.
			if (ModifierKeys == Keys.Control && sender.Equals(this) == true)
			{
				handleZoom(e);
			}

			else if (ModifierKeys == Keys.None)
			{
				if (ePTZType.DIGITAL == this.PTZType && MouseButtons.Right == e.Button)
				{
					if (mPicThumbNail.Visible == false)
					{
						showThumbnail(true);
					}
					else
					{
						showThumbnail(false);
					}
				}
				else if (MouseButtons.Left == e.Button)
				{
					// mbMouseWasDragged is cleared here so the next plain left click pans instead
					// of zooming to the old rectangle again.
					if (mbMouseWasDragged == true)
					{
						handleZoomToFit(e);
						mbMouseWasDragged = false;
					}
					else
					{
						handlePanTilt (sender, e);
					}
				}
			}
			if (ePTZType.DIGITAL == this.PTZType)
			{
                // Only a paused picture is repainted here; while playing, the display thread
                // redraws on its next frame.
                if (PAUSE.Equals(true) == true)
                {
					Rectangle srcRect = new Rectangle(0,0,0,0);
					Rectangle destRect = new Rectangle(0,0,0,0);

					if (ePTZType.DIGITAL == PTZType && 0.0f < mfDZoomValue)
					{												
						//Converting Client Coordinates to Image Coordinates
						srcRect.X = (int)mfDZoomRectTLX * mBMImageBuffer.Width / this.Width;
						// The cast binds to the float before the multiply, so the fraction is
						// dropped first and the integer division truncates; e.g. TLY 100.7 with a
						// 480-high image and a 240-high draw area gives 100*480/240 = 200.
						srcRect.Y = (int)mfDZoomRectTLY * mBMImageBuffer.Height / iDrawAreaHeight;
						srcRect.Width = (int)mfDZoomRectWidth * mBMImageBuffer.Width / this.Width;
						srcRect.Height = (int)mfDZoomRectHeight * mBMImageBuffer.Height / iDrawAreaHeight;
						destRect.X = 0;
						destRect.Y = 0;
						destRect.Width = this.Width;
						destRect.Height = iDrawAreaHeight;
					}
					mGPlaybackGraphics.DrawImage(mBMImageBuffer, destRect, srcRect, GraphicsUnit.Pixel);


					if ((false == SHOWLIVEVIDEO) && 
						(mPicThumbNail != null) && 
						(mGThumbnailGraphics != null) && 
						ePTZType.DIGITAL == PTZType)
					{
						// The thumbnail shows the whole frame shrunk to its box, with the mark
						// rectangle drawn from its top-left and bottom-right corner fields.
						mGThumbnailGraphics.DrawImage(mBMImageBuffer, 0,0,mPicThumbNail.Width, mPicThumbNail.Height);

						mGThumbnailGraphics.DrawRectangle(mPThumbnailMarkRectPen, 
							mfThumbnailMarkTLX, mfThumbnailMarkTLY, 
							mfThumbnailMarkBRX - mfThumbnailMarkTLX, mfThumbnailMarkBRY - mfThumbnailMarkTLY);
					}
				}
			}

			// Whatever cursor was set above, the hand cursor is restored before returning, so the
			// wait cursor lasts only while this handler works.
			this.Cursor = System.Windows.Forms.Cursors.Hand;
		}

		private void handleMouseEnter(object sender, System.EventArgs e)
		{
			// Focus is taken on entry only when the control has no parent form or that form
			// already contains focus.
			if(this.ParentForm == null || (this.ParentForm != null && this.ParentForm.ContainsFocus.Equals(true) == true))
			{
				this.Focus();

					if (true == mbShowHoverToolbar)
					{
						panelToolBar.Visible = true;
						// The status label spans the whole control, so it is sent behind to keep
						// the toolbar panel visible.
						mLblStatus.SendToBack();
						if (onCustomMouseEnter != null)
						{						
							onCustomMouseEnter(sender, e);
						}
					}
			}
		}
		
		private void PelreTec_MouseLeave(object sender, System.EventArgs e)
		{
			// MouseLeave also fires when the cursor moves onto a child control such as the
			// toolbar. The toolbar is therefore hidden only when the cursor is outside the client
			// area, and the bottom ADSTEPVALUE pixels count as outside.
			Point ptCCoord = this.PointToClient(Cursor.Position);
			if (ptCCoord.X >= this.Width || ptCCoord.X <= 0 ||
				ptCCoord.Y >= this.Height - ADSTEPVALUE || ptCCoord.Y <= 0)
			{
				panelToolBar.Visible = false;
				if (onCustomMouseLeave != null)
				{
					onCustomMouseLeave(sender, e);
				}
			}
		}

		private void handleWheelScrolled(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// Wheel zoom is ignored for fisheye cameras and within the top 15 pixels of the
			// control.
			if(FishEyeCam == 0)
			{
				if (this.PointToClient(System.Windows.Forms.Cursor.Position).Y >= 15)
				{					
					this.Cursor = Cursors.WaitCursor;
					handleZoom(e);
					this.Cursor = Cursors.Hand;
				}
			}
		}
		
		#endregion //closed-region

		private void restartVideoThread()
		{
			stopPlayback();
		}

		/// <summary>
		/// Runs on its own thread. Each minute it requests touchLiveUID for mulUID, and the URL is
		/// rebuilt each round, so a changed ZerverIP or UID takes effect. The first request comes
		/// only after the first 60-second sleep. The loop ends only through Thread.Abort, whose
		/// exception is swallowed here.
		/// </summary>
		private void touchLiveUID()
		{
			string sURL="";

			try
			{
                while (true)
					{
					sURL = PelneMex.CommonLib.ProtocolPrefix + ZerverIP + "/vz-cgi/touchLiveUID?UID="+mulUID;
					
					Thread.Sleep(60000);


					makeHttpRequest(sURL, true, RESPTIMEOUT);
				}
			}
			catch (ThreadAbortException)
			{
			}
		}


		/// <summary>
		/// Display loop, run on a worker thread. Each outer pass waits for a first image, then
		/// reads seconds with getNext or getPrev. Frames are played from index 0 up, or from 29
		/// down in reverse, stepping by an amount chosen from CURRSPEED. bIsDisplayThreadAlive is
		/// true while the loop runs and is cleared before every return.
		/// </summary>
		private  void dispVideoMultiBuffThread()
		{  
			MemoryStream imgStream = null;
			byte [] localImgBytes = null;
			bool bLocalCompleteIFrameAvailable=false;

			bIsDisplayThreadAlive = true;

			// With acceleration on, both handles start out allocated for a boxed zero, so
			// IsAllocated in the cleanup path is already true before the first frame.
			if(UseImgAccl)
			{
				gcLocalImgBytes = GCHandle.Alloc(0);
				gcbmpBytes = GCHandle.Alloc(0);
			}
	        if (FishEyeCam != 0)
			{
				GCHandle.Alloc(0);
   				GCHandle.Alloc(0);
			}

			int iImgDataIndex = 0;

			while (!bAbortDisplayThread)
			{
				try
				{
					Monitor.Enter(mOImageSync);
					try
					{
						// The wait is in a loop, so the condition is checked again after each
						// wake. Whoever sets mbFirstImageAvailable or the abort flag must pulse
						// mOImageSync for this wait to end.
						while (!bAbortDisplayThread && !mobjContainerMgr.mbFirstImageAvailable)
						{							
							setDebugText("Buffering...");
							Monitor.Wait(mOImageSync);
						}
						
						if (bAbortDisplayThread == true)
						{
							bIsDisplayThreadAlive = false;
							return;
						}
						setDebugText("");
						CURR_DISP_TIME = mdtCurrFetchTime;

						//curr_disp_time is the src time, 
						//and from here, as the records are read by retrieving
						//the contained info in it, this is updated accordingly
						iImgDataIndex	 = (FORWARD == true) ? 0 : BUFFER_MINUS1; 
					}
					finally
					{
						Monitor.Exit(mOImageSync);
					}
					
					int iRandNumber = 0;
					
					secondData dataForSec = null;
					int imgNum;
					bool bOnlyPBaseThere;

					// Nothing inside this loop changes iImgDataIndex, so once it is non-negative
					// the loop keeps reading seconds until the abort flag is set or a return is
					// reached.
					while (iImgDataIndex >= 0 && !bAbortDisplayThread)
					{
						if (mbIsFirstFrametoDisp == true)
						{
							mbIsFirstFrametoDisp = false;
						}
						dataForSec = null;

						if (FORWARD == true)
						{
							dataForSec = mobjContainerMgr.getNext();
						}
						else
						{
							dataForSec = mobjContainerMgr.getPrev();
						}

						imgNum = (FORWARD == true) ? 0 : 29;

						// Seconds whose SECDATAPRESENT is false go to the else branch, which shows
						// a no-recording status instead of frames.
						if (dataForSec != null && dataForSec.SECDATAPRESENT.Equals(true))
						{
								showStatus("", false);
								CURR_DISP_TIME = dataForSec.TIME;
								
								// mlNvrTimeOffset is in ticks; an offset of 36,000,000,000 ticks
								// adds one hour to the displayed time.
								if (mlNvrTimeOffset != 0)
								{
									CURR_DISP_TIME = CURR_DISP_TIME.AddTicks(mlNvrTimeOffset);
								}

								if (mbEndTimeSet == true)
								{
									// Forward play stops once the displayed time passes
									// mdtEndTime. Reverse play stops once the time falls before
									// mdtCurrFetchTime, the time this pass started from. The stop
									// happens only when an onEndTimeCustomReached handler is
									// attached; otherwise playback continues.
									if ((DateTime.Compare(CURR_DISP_TIME,  mdtEndTime) > 0 &&
										FORWARD == true) || 
										(DateTime.Compare(CURR_DISP_TIME, mdtCurrFetchTime) < 0 &&
										FORWARD == false))
									{
										if (null != onEndTimeCustomReached)
										{
											mbEndTimeReached = true;
											onEndTimeCustomReached();
											bIsDisplayThreadAlive = false;
											return;
										}
									}
								}
								setStatusBarText((FORWARD == true)? DISPLAYING + CURR_DISP_TIME.ToString() 
									:  REVERSE + CURR_DISP_TIME.ToString());

								bOnlyPBaseThere = false;

								// Frames are read only while imgNum stays within 0 to
								// ImgDataCount-1, so a step past either end finishes the second.
								while (!bAbortDisplayThread && 
									(dataForSec.ImgDataCount() > imgNum && 
									imgNum >= 0))
								{
									// Reset for each frame. The catch blocks set it when decoding
									// fails, so that frame's stream and pinned handles are
									// released instead of drawn.
									bLocalCompleteIFrameAvailable = false;
									imageData imgData = null;

									imgData = dataForSec.getImageData(imgNum);
									// A single-step request sets PAUSE and clears itself, so the
									// pause wait below holds this frame until PAUSE is cleared
									// again.
									if (ShowNextFrame == true)
									{
										PAUSE = true;
										ShowNextFrame = false;
									}								
						

									localImgBytes = imgData.IMAGEBYTES;
						
									// Frames without bytes are skipped, but imgNum still advances
									// by the speed step below.
									if (localImgBytes != null)
									{
										bOnlyPBaseThere = true;
										// mOSecSync guards the pause. Clearing PAUSE or setting
										// the abort flag must be followed by a pulse on this
										// monitor, or the thread keeps waiting. The status is
										// shown outside the lock: it waits for the UI thread,
										// which takes the lock to set PAUSE.
										while (PAUSE && !bAbortDisplayThread)
										{
											setStatusBarText(PAUSED + CURR_DISP_TIME.ToString()+ "-"+imgNum.ToString());
											lock (mOSecSync)
											{
												if (PAUSE && !bAbortDisplayThread)
													Monitor.Wait(mOSecSync);
											}
										}

										if (bAbortDisplayThread == true)
										{
											bIsDisplayThreadAlive = false;
											return;
										}
						
										int nbmpWidth = 0;

										// Without playback graphics nothing is decoded or drawn,
										// but the thumbnail step after this block still runs.
										if (mGPlaybackGraphics != null)
										{
											lock(this)
											{
												try
												{
													// UseImgAccl is read once, so a change from another
													// thread cannot switch paths partway through a
													// frame.
													bool bTempUseImgAccl = UseImgAccl;
													if (bTempUseImgAccl == true)
													{
														gcLocalImgBytes = GCHandle.Alloc(localImgBytes, GCHandleType.Pinned);
														// This is the useful part, here we pin two objects
														gcbmpBytes = GCHandle.Alloc(mDispVideoBMPBytes, GCHandleType.Pinned);

														// This method gets the address of the pinned object.
														IntPtr imgbytesAP = gcLocalImgBytes.AddrOfPinnedObject();
														IntPtr bmpbytesAP = gcbmpBytes.AddrOfPinnedObject();


														// JpegToBitmap is given the pinned JPEG, the control
														// width and the draw-area height. It writes into
														// mDispVideoBMPBytes and reports a byte count
														// through nbmpWidth, which bounds the stream below.
														JpegToBitmap(imgbytesAP, localImgBytes.Length, bmpbytesAP, ref nbmpWidth, this.Width, iDrawAreaHeight);

													
														imgStream = new MemoryStream(mDispVideoBMPBytes, 0, nbmpWidth);
														replaceImageBuffer(imgStream);
														imgStream.Close();

														// Both handles are freed as soon as the native call
														// and the decode are done, so the arrays are no
														// longer pinned.
														gcbmpBytes.Free();
														gcLocalImgBytes.Free();
													}
													else
													{
														imgStream = new MemoryStream(localImgBytes, 0,localImgBytes.Length);
														replaceImageBuffer(imgStream);
		
														if (FishEyeCam != 0)
														{
															// For fisheye cameras the decoded frame is
															// re-encoded as BMP, and the bytes after the file
															// header are copied into mSrcBMPBytesSerial for
															// LS_ProcessBitmap.
															mDispVideoBMPBytes = imageToByteArray(mBMImageBuffer);															
															mBMImageBuffer.Dispose();
															
															// The copy starts at BMPFILE_HEADERLEN, so element 0
															// of mSrcBMPBytesSerial receives the first byte
															// after the file header.
															for (int jx=(int)BMPFILE_HEADERLEN; jx < mDispVideoBMPBytes.Length; jx++)
															{
																mSrcBMPBytesSerial[jx - BMPFILE_HEADERLEN] = 
																	mDispVideoBMPBytes[jx];
															}
								
															gcSourceBmpBytes = GCHandle.Alloc(mSrcBMPBytesSerial, GCHandleType.Pinned);
															IntPtr srcbmpbytesAP = gcSourceBmpBytes.AddrOfPinnedObject();
					
															gcDestBmpBytes = GCHandle.Alloc(mDestBMPBytesSerial, GCHandleType.Pinned);
															IntPtr destbmpbytesAP = gcDestBmpBytes.AddrOfPinnedObject();
					
															// Camera geometry and the starting pan, tilt and
															// zoom are sent only on the first fisheye frame, and
															// the same values are stored in the mfFishEye
															// fields.
															if (true == mbFirstFishEyeCall)
															{
																if (true == miFishEyeCam.Equals(2))
																{
																	//Dome
																	LS_SetCameraIsDome(miUniqueIdForLS, true);
																	LS_SetPTZ(miUniqueIdForLS , 0, -60, 0.5, true);
																	mfFishEyeTilt = (float)DEF_DOME_FISHEYE_TILT;
																}
																else
																{
																	//Non-Dome
																	LS_SetCameraIsDome(miUniqueIdForLS, false);
																	LS_SetPTZ(miUniqueIdForLS, 0, 0, 0.5, true);
																	mfFishEyeTilt = 0.0f;
																}

																mfFishEyePan = 0.0f;
																mfFishEyeZoom = 0.5f;
																mbFirstFishEyeCall = false;
															}

															// Reads the pinned source pixels and writes the
															// result into mDestBMPBytesSerial for a miDestWidth
															// by miDestHeight output.
															LS_ProcessBitmap(
																miUniqueIdForLS,
																srcbmpbytesAP, 
																destbmpbytesAP,
																miDestWidth,
																miDestHeight,
																FishEyeViewMode);
	
															// A file header is written in front of the processed
															// pixels so that Image.FromStream can read them as a
															// BMP.
															imgStream = new MemoryStream(mDoDispVideoDestBMPBytes, 0, mDoDispVideoDestBMPBytes.Length);
															RebuildBitmap(mDestBMPBytesSerial,mDestBMPBytesSerial.Length,imgStream);
															// Position is reset because RebuildBitmap leaves it
															// after the last byte written.
															imgStream.Position = 0;
															mBMImageBuffer = System.Drawing.Image.FromStream(imgStream);
	
															if (gcSourceBmpBytes.Equals(null) == false)
															{
																gcSourceBmpBytes.Free();
															}
															if (gcDestBmpBytes.Equals(null) == false)
															{
																gcDestBmpBytes.Free();
															}
														}
													}											
												}								
												catch (ExecutionEngineException eee)
												{								
													logError("displayVideoThread - ExecutionEngineException: " + eee.ToString());
													bLocalCompleteIFrameAvailable = true;
												}
												catch (Exception exp)
												{
													logError("displayVideoThread - Point 1: " + exp.ToString()+ ", zerverIp: " +  ZerverIP + ", camIndex: " + CamIndex);
													bLocalCompleteIFrameAvailable = true;
												}									
											}
											
											// The crop rectangles are rebuilt from the zoom fields
											// on every frame, so a zoom change from the UI thread
											// shows on the next frame.
											if (bLocalCompleteIFrameAvailable.Equals(false))
											{
												if (ePTZType.DIGITAL == PTZType && 0.0f < mfDZoomValue)
												{
													//Converting Client Coordinates to Image Coordinates
													mSrcRect.X = (int)mfDZoomRectTLX * mBMImageBuffer.Width / this.Width;
													mSrcRect.Y = (int)mfDZoomRectTLY * mBMImageBuffer.Height / iDrawAreaHeight;
													mSrcRect.Width = (int)mfDZoomRectWidth * mBMImageBuffer.Width / this.Width;
													mSrcRect.Height = (int)mfDZoomRectHeight * mBMImageBuffer.Height / iDrawAreaHeight;
													mDestRect.X = 0;
													mDestRect.Y = 0;
													mDestRect.Width = this.Width;
													mDestRect.Height = iDrawAreaHeight;
												}
												else
												{
													// Without digital zoom, the whole image is stretched
													// to the control width and the draw-area height.
													mSrcRect.X = 0;
													mSrcRect.Y = 0;
													mSrcRect.Width = mBMImageBuffer.Width;
													mSrcRect.Height = mBMImageBuffer.Height;
													mDestRect.X = 0;
													mDestRect.Y = 0;
													mDestRect.Width = this.Width;
													mDestRect.Height = iDrawAreaHeight;
												}

												lock (this)
												{
													mGPlaybackGraphics.DrawImage(mBMImageBuffer, mDestRect, mSrcRect, GraphicsUnit.Pixel);

													// The frame draw covers the whole area, so visible
													// alert text is painted again over each frame.
													if (mAlertTextVisible)
													{
														mGPlaybackGraphics.DrawString(mAlertText, mAlertFont, mAlertBrush, mAlertRect, mDrawFormat);
													}
													mGPlaybackGraphics.Flush();
												}

												
												// While dragging, the selection rectangle is redrawn
												// over each frame and normalized so any drag
												// direction gives a positive size; a drag from
												// (200,150) to (50,40) draws at (50,40) with size
												// 150x110.
												if (mbMouseWasDragged == true)
												{
													int iStartX, iStartY, iEndX, iEndY;							
						
													iStartX = (miDragStartX < miDragEndX) ? (miDragStartX) : (miDragEndX);
													iStartY = (miDragStartY < miDragEndY) ? (miDragStartY) : (miDragEndY);
													iEndX = (miDragStartX > miDragEndX) ? (miDragStartX) : (miDragEndX);
													iEndY = (miDragStartY > miDragEndY) ? (miDragStartY) : (miDragEndY);
						
													mGPlaybackGraphics.DrawRectangle(mPDragRectPen, iStartX, iStartY, iEndX - iStartX, iEndY - iStartY);
												}
								
												// SLEEP is spread over the second's frames; e.g.
												// 1000 over 25 frames gives 40 ms per frame.
												Thread.Sleep(SLEEP/dataForSec.NoOfFrames);
											}
											else
											{
												// After a failed decode, the stream and any handles
												// still allocated are released. The IsAllocated
												// checks skip handles that were already freed.
												localImgBytes = null;
																	
												if (imgStream != null)
												{
													imgStream.Flush();
													imgStream.Close();
													imgStream = null;
												}
												if (gcbmpBytes.IsAllocated)
												{
													gcbmpBytes.Free();
												}
												if (gcLocalImgBytes.IsAllocated)
												{
													gcLocalImgBytes.Free();
												}
												if (gcSourceBmpBytes.IsAllocated)
												{
													gcSourceBmpBytes.Free();
												}
												if (gcDestBmpBytes.IsAllocated)
												{
													gcDestBmpBytes.Free();
												}
											}
										}

										// The thumbnail is refreshed for every frame that had
										// bytes, including ones that failed to decode, using
										// whatever image mBMImageBuffer holds.
										lock (this)
										{
											if (SHOWLIVEVIDEO.Equals(false) && 					
												(mPicThumbNail != null) && 
												(mGThumbnailGraphics != null) && 
												ePTZType.DIGITAL == PTZType)
											{
												mGThumbnailGraphics.DrawImage(mBMImageBuffer, 0,0,mPicThumbNail.Width, mPicThumbNail.Height);

												mGThumbnailGraphics.DrawRectangle(mPThumbnailMarkRectPen, 
													mfThumbnailMarkTLX, mfThumbnailMarkTLY, 
													mfThumbnailMarkBRX - mfThumbnailMarkTLX, mfThumbnailMarkBRY - mfThumbnailMarkTLY);
											}
											else if ((mPicThumbNail == null) ||
													(mGThumbnailGraphics == null))
											{
												// A missing thumbnail or thumbnail graphics produces
												// a status message only under digital PTZ.
												if (ePTZType.DIGITAL == PTZType)
												{
													showStatus(mKInvalidThmbNailFrameStr);
												}
											}
										}
									}

									int iIncFrameVal = 0;

										
									// Frame step per speed: half and normal advance one frame,
									// double two, triple three, quad and quintal four, and any
									// other value one.
									switch (CURRSPEED)
									{
										case (int) eSpeedHalf:
											iIncFrameVal++;
											break;
										case (int) eSpeedNormal:
											iIncFrameVal++;
											break;
										case (int) eSpeedDouble:
											iIncFrameVal += 2;
											break;
										case (int) eSpeedTripal:
											iIncFrameVal += 3;
											break;
										case (int) eSpeedQuad:
										case (int) eSpeedQuintal:
											iIncFrameVal += 4;
											break;
										default:
											iIncFrameVal++;
											break;
									}


									if (FORWARD == true)
									{									
										imgNum += iIncFrameVal;
									}
									else
									{
										imgNum -= iIncFrameVal;
										// In reverse, stepping below 0 before any frame with bytes
										// has been seen retries frame 0 once. For example, at step
										// 4 from imgNum 2 the value becomes -2 and is reset to 0,
										// and the following step ends the second.
										if (imgNum < 0 && bOnlyPBaseThere == false)
										{
											imgNum = 0;
											bOnlyPBaseThere = true;
										}
									}
								}//end of frame for-loop
								if (bAbortDisplayThread == true)
								{
									bIsDisplayThreadAlive = false;
									return;
								}
								
						}
						else
						{
							// A time in year 1900 or earlier shows no status. Otherwise the status
							// names the empty second, and the 150 ms sleep paces the search
							// through empty seconds.
							if (dataForSec.TIME.Year > 1900)
							{
								CURR_DISP_TIME = dataForSec.TIME;
								if (mlNvrTimeOffset != 0)
								{
									CURR_DISP_TIME = CURR_DISP_TIME.AddTicks(mlNvrTimeOffset);
								}								
								showStatus("No Recordings found for second: " + CURR_DISP_TIME, true);
								setStatusBarText("Searching for video...");
								Thread.Sleep(150); //to avoid dark noise effect,
							}
						}
						// When bRaiseEventDispSec is set, FIN_DISP_SEC is raised after every
						// second, whether it was shown or empty.
						if (bRaiseEventDispSec == true)
						{
							FIN_DISP_SEC = true;
						}
						
						iRandNumber = 0;
						
						switch (CURRSPEED)
						{					
							case (int) eSpeedQuad:				
								iRandNumber += 2;
								break;
							case (int) eSpeedQuintal:				
								iRandNumber += 3;
								break;							
							default:
								iRandNumber ++;
								break;
						}					
					}//end of second while-loop

					
					if (bAbortDisplayThread == true)
					{
						bIsDisplayThreadAlive = false;
						return;
					}
				}

				catch(ThreadAbortException)
				{							
					// Thread.Abort lands here and drops the buffers. When an end time was set, the
					// status tells whether playback reached that time or was stopped earlier.
					mDispVideoBMPBytes = null;
					localImgBytes = null;
					imgStream = null;
					if (mbEndTimeSet == true)
					{
						if (mbEndTimeReached == true)
						{
							showStatus("End Time Reached");
						}
						else
						{
							showStatus(STOPPED);
						}

						setStatusBarText(STOPPED);
						showThumbnail(false);
					}
					bIsDisplayThreadAlive = false;
					return;
				}
			
				catch(Exception tne)
				{
					// Other exceptions are logged, and the outer loop starts over by waiting again
					// for the first image.
					logError("dispVideoMultiBuffThread Point 2: " + tne.ToString());
				}
			}//end of main while-loop

			bIsDisplayThreadAlive = false;
		} //end of method

		/// <summary>
		/// Makes the picture in the stream the frame buffer and disposes the frame it replaces.
		/// </summary>
		private void replaceImageBuffer(Stream imgStream)
		{
			System.Drawing.Image imgPrevBuffer = mBMImageBuffer;
			// The new image is assigned before the old one is disposed, so mBMImageBuffer never
			// refers to a disposed image.
			mBMImageBuffer = System.Drawing.Image.FromStream(imgStream);
			if (imgPrevBuffer != null)
			{
				imgPrevBuffer.Dispose();
			}
		}

		// Image to byte array
		internal byte[] imageToByteArray(System.Drawing.Image imageIn)
		{
			// Returns the whole BMP file, header included; the display loop skips
			// BMPFILE_HEADERLEN bytes to reach what follows.
			MemoryStream ms = new MemoryStream();
			imageIn.Save(ms,System.Drawing.Imaging.ImageFormat.Bmp);
			return ms.ToArray();
		}

		/// <summary>
		/// Writes a BMP file header followed by data into ms at its current position. bfOffBits 54
		/// places the pixels after a 14-byte file header and a 40-byte info header, so data must
		/// begin with that info header. The fields are written in BMP header order, and their
		/// declared types in BITMAPFILEHEADER set the byte widths.
		/// </summary>
		internal void RebuildBitmap(byte[] data,int biSize,MemoryStream ms)
		{
			BITMAPFILEHEADER bfh= new BITMAPFILEHEADER();

			bfh.bfType = BMP_MAGIC_COOKIE;
			bfh.bfReserved1 = 0;
			bfh.bfReserved2 = 0;
			bfh.bfOffBits = 54;
			bfh.bfSize = BMPFILE_HEADERLEN + biSize;

			BinaryWriter bw = new BinaryWriter(ms);

			bw.Write(bfh.bfType);
			bw.Write(bfh.bfSize);
			bw.Write(bfh.bfReserved1);
			bw.Write(bfh.bfReserved2);
			bw.Write(bfh.bfOffBits);
			bw.Write(data);
		}

		/// <summary>
		/// Writes the same header and data as RebuildBitmap to dstFileName; FileMode.Create
		/// truncates an existing file.
		/// </summary>
		internal void ExportSerializedBitmap(byte[] bitmap, int biSize, string dstFileName)
		{
			BITMAPFILEHEADER bfh= new BITMAPFILEHEADER();

			bfh.bfType = BMP_MAGIC_COOKIE;
			bfh.bfSize = BMPFILE_HEADERLEN + biSize;
			bfh.bfReserved1 = 0;
			bfh.bfReserved2 = 0;
			bfh.bfOffBits = 54;

			FileStream fileBitmap = new FileStream(dstFileName, FileMode.Create);
			BinaryWriter bw = new BinaryWriter(fileBitmap);

			bw.Write(bfh.bfType);
			bw.Write(bfh.bfSize);
			bw.Write(bfh.bfReserved1);
			bw.Write(bfh.bfReserved2);
			bw.Write(bfh.bfOffBits);
			bw.Write(bitmap);

			bw.Close();
			fileBitmap.Close();
		}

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

		public void setAlertTextColor(System.Drawing.Color alertTxtColor)
		{
			mAlertColor = alertTxtColor;
			// A new brush is made on each colour change because the display thread draws the alert
			// with mAlertBrush, not mAlertColor.
			mAlertBrush = new SolidBrush(mAlertColor);
		}

		/// <summary>
		/// Sets the defaults: red 14-point Arial reading "ALERT", hidden. The alert rectangle is
		/// taken from the control's current position and size, offset down by MEANVALUE.
		/// </summary>
		public void initAlertParams()
		{
			mAlertColor = Color.Red;
			mDrawFormat = new StringFormat();
			mDrawFormat.FormatFlags = StringFormatFlags.FitBlackBox;         
			mStartLoc  = new Point(this.Left, this.Top+MEANVALUE);
			mRectSize  = new Size(this.Width, this.Height);
			mAlertFont = new Font("Arial", 14);
			mAlertBrush = new SolidBrush(mAlertColor);
			mAlertRect  = new Rectangle(mStartLoc, mRectSize);
			mAlertText = "ALERT";
			mAlertTextVisible = false;
		}
		
		/// <summary>
		/// Stops the live MJPEG stream first, then aborts the request and closes the response
		/// stream and the response. The inner try lets a failing Abort still reach the closes, and
		/// any other error is logged.
		/// </summary>
		internal void closeStreams(WebRequest webReq, HttpWebResponse webResp, Stream streamResp)
		{
			try
			{
				killLiveMJPG();
				try
				{
					if (webReq != null)
					{
						webReq.Abort();
					}
				}
				catch (Exception exp)
				{
					logError("closeStreams: webReq:" + exp.ToString());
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
			catch (Exception ex)
			{
				logError("closeStreams:" + ex.ToString());
			}
		}

		/// <summary>
		/// Runs on its own thread and adds 5 every PTZINTERVAL ms, wrapping from 95 back to 0 then
		/// 5, until mbShowProgressUpdate is cleared; then the bar is hidden.
		/// </summary>
		private void connectionProgressUpdate()
		{
			mPBConnectionProgress.Value = 0;
			mPBConnectionProgress.BringToFront();
		
			while (mbShowProgressUpdate)
			{
				if (mPBConnectionProgress.Value >= 95)
				{
					mPBConnectionProgress.Value = 0;
				}

				mPBConnectionProgress.Value += 5;
	
				System.Threading.Thread.Sleep(PTZINTERVAL);
			}

			mPBConnectionProgress.Visible = false;
			mPBConnectionProgress.Enabled = false;
			mPBConnectionProgress.SendToBack();
		}

		private void startConnectionProgressThread()
		{
			// The flag is set before the thread starts so that its loop does not exit at once.
			mbShowProgressUpdate = true;
			mTConnectProgressThread = new System.Threading.Thread(new ThreadStart(connectionProgressUpdate));
			mTConnectProgressThread.Start();
		}
		
		private void stopConnectionProgressThread()
		{
			// mTConnectProgressThread is created only by startConnectionProgressThread, so that
			// method must have run first.
			mbShowProgressUpdate = false;
			mTConnectProgressThread.Abort();
		}

		internal static void showError(string sMessage)
		{
			MessageBox.Show(sMessage,"Playback Control",MessageBoxButtons.OK,  MessageBoxIcon.Exclamation);

		}


		#region StringParserUtils

		/// <summary>
		/// Each character of delimStr is a separate delimiter, so ",;" splits on either one, and
		/// adjacent delimiters give empty entries.
		/// </summary>
		private string[] splitString(string parentString, string delimStr)
		{
			string[] resultString = null;
			char [] delimiter = delimStr.ToCharArray();

			resultString = parentString.Split(delimiter);
		
			return resultString;
		}

		#endregion //closed-region
		
		#region MouseHandlingsForButtonControls

		/// <summary>
		/// The status label covers the whole control, so a press on it selects the control and is
		/// forwarded with the control as sender.
		/// </summary>
		private void mLblStatus_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			SELECTED = true;
			if (onCustomMouseClicked != null)
			{				
				onCustomMouseClicked(this,e);
			}
		}

		/// <summary>
		/// Unlike PelreTec_MouseLeave, the whole height counts as inside here. The toolbar
		/// children's leave handlers below call this method, so the toolbar hides only once the
		/// cursor has left the control.
		/// </summary>
		private void panelToolBar_MouseLeave(object sender, System.EventArgs e)
		{
			Point ptCCoord = this.PointToClient(Cursor.Position);
			if (ptCCoord.X >= this.Width || ptCCoord.X <= 0 ||
				ptCCoord.Y >= this.Height || ptCCoord.Y <= 0)
			{

				panelToolBar.Visible = false;
				if (onCustomMouseLeave != null)
				{
					onCustomMouseLeave(sender, e);
				}
			}
		}

		private void dtTimePickStartDate_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void cmbHour_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void cmbMin_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnSearch_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnLiveVideo_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnSync_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnPlay_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnPause_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnStop_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnReverse_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnForward_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void cmbSpeed_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnViewSnapShots_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		private void btnToggle_MouseLeave(object sender, System.EventArgs e)
		{
			panelToolBar_MouseLeave(sender, e);
		}

		/// <summary>
		/// These leave handlers are empty, so leaving these controls does not affect the toolbar.
		/// </summary>
		private void btnGo_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void btnFullScreen_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void btnCameraControl_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void btnMoveRight_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void btnMoveLeft_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void btnMoveDown_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void btnMoveUp_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void btnZoomIn_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void btnZoomOut_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void mPicThumbNail_MouseLeave(object sender, System.EventArgs e)
		{
		}
		#endregion
		
		/// <summary>
		/// Shifts the digital-zoom centre by the click's offset from the control centre, converted
		/// into zoom-space units at the current zoom and subtracted from the current rectangle's
		/// centre.
		/// </summary>
		public void doDigitalPTZ(int X, int Y)
		{
			float fCWidth, fCHeight;

			fCWidth = mfDZoomRectTLX + (mfDZoomRectWidth / 2.0f);
			fCHeight = mfDZoomRectTLY + (mfDZoomRectHeight / 2.0f);


			fCWidth -= convertToZoomSpaceValue(this.Width/2 - X, mfDZoomValue);
			fCHeight -= convertToZoomSpaceValue(this.Height/2 - Y, mfDZoomValue);
			setDZoomCenterAt((int) fCWidth, (int)fCHeight);		
		}

		private void resizeComponents()
		{
			// The progress bar spans a third of the width in the bottom-left, 5 pixels above the
			// bottom edge.
			mPBConnectionProgress.Width = this.Width/3;
			mPBConnectionProgress.Height = ADSTEPVALUE;
			mPBConnectionProgress.Top = this.ClientSize.Height - mPBConnectionProgress.Height - 5;
			mPBConnectionProgress.Left = 40;

			mLblStatus.Width = this.Width;
			mLblStatus.Height = this.Height;
			mLblStatus.Top = mLblStatus.Left = 0;

			// The thumbnail is one fifth of each dimension in the top-left corner; a 640x480
			// control gives a 128x96 thumbnail.
			mPicThumbNail.Width = this.Width/5;
			mPicThumbNail.Height = this.Height/5;
			mPicThumbNail.Top = mPicThumbNail.Left = 0;
			// Graphics objects are recreated on every resize because CreateGraphics is tied to the
			// current size; the previous ones are disposed under the lock that the display threads
			// draw under. Resetting the zoom to -1 turns digital zoom off.
			lock (this)
			{
				if (mGPlaybackGraphics != null)
					mGPlaybackGraphics.Dispose();
				if (mGThumbnailGraphics != null)
					mGThumbnailGraphics.Dispose();
				mGPlaybackGraphics = this.CreateGraphics();
				mGThumbnailGraphics = mPicThumbNail.CreateGraphics();
			}
			iDrawAreaHeight = this.Height;

			setDigitalZoomValue(-1.0f);
		}

		private void PelreTec_SizeChanged(object sender, System.EventArgs e)
		{
			resizeComponents();
		}

		/// <summary>
		/// Appends a timestamped entry and a separator line to logs/StreamingPlaybackLog.log under
		/// AppStartupPath. Past 2,000,000 bytes the file is copied over the _old file and deleted,
		/// so at most two log files exist. Every error is swallowed, so logging never throws into
		/// its callers.
		/// </summary>
		internal void logError(string sError)
		{
			try
			{
				// This is the drawing lock, so a log write waits for any frame being drawn, and
				// frames wait for it.
				lock (this)
				{
					bool bDirExists;
					bDirExists = Directory.Exists(AppStartupPath + "/logs");
					if (bDirExists == false)
					{
						Directory.CreateDirectory(AppStartupPath + "/logs");
					}
					FileInfo fi = new FileInfo(AppStartupPath + "/logs/StreamingPlaybackLog.log");
					if (fi.Exists == true &&  2000000 < fi.Length)
					{
						File.Copy(AppStartupPath + "/logs/StreamingPlaybackLog.log",
							AppStartupPath + "/logs/StreamingPlaybackLog_old.log", true);
						File.Delete(AppStartupPath + "/logs/StreamingPlaybackLog.log");
					}

					StreamWriter lgWriter  = new StreamWriter(AppStartupPath + "/logs/StreamingPlaybackLog.log", true);
					lgWriter.WriteLine(System.DateTime.Now + "-" + sError);
					lgWriter.WriteLine("*****");
					lgWriter.Close();
				}
			}
			catch
			{
			}
		}
	}

	// Delegate type declaration.
	public delegate void EndTimeReachedDelegate();

}
