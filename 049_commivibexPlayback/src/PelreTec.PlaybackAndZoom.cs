/*
 * Plays recorded camera images from a server inside a user control and lets the user zoom and pan
 * the picture digitally with the mouse. showVideo checks the requested start time against the
 * server's clock, sizes the decode buffers, then starts worker threads: either a fetch and a
 * display thread sharing alFetchBuffer and alDisplayBuffer, or a containerMgr feeding one
 * multi-buffer display thread, plus optional live-video threads. stopPlayback ends the same
 * threads, partly by Thread.Abort and partly by setting bAbortDisplayThread and pulsing
 * mOImageSync, then frees the buffers. The digital zoom keeps one rectangle in control
 * coordinates, driven by a percentage in mfDZoomValue, and mirrors it into a marker on the
 * thumbnail at one fifth scale. The mouse handlers feed drags, clicks and wheel steps into those
 * zoom setters.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Net;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using PelneMex;
using JaldeVan;

namespace com.mivibex.Playback {
	public partial class PelreTec : UserControl {
		private int SRCCOPY = 13369376;
		private bool bForward = true;
		private int miFpsLimit = 30;
		private bool mbShowHoverToolbar = true;
		private ArrayList alFetchBuffer = new ArrayList();
		/// <summary>
		/// stopPlayback empties this buffer and alFetchBuffer when it stops the matching threads,
		/// so a restarted run begins with empty buffers.
		/// </summary>
		private ArrayList alDisplayBuffer = new ArrayList();
		private String mstrCurrSpeed = "Normal";
		private int SLEEP = 990;
		internal int BUFFERSIZE = 5;
		/// <summary>
		/// Holds BUFFERSIZE minus one (5 - 1 = 4); the two starting values have to be changed
		/// together to stay in step.
		/// </summary>
		private int BUFFER_MINUS1 = 4;
		/// <summary>
		/// showVideo sets this back to true on every start.
		/// </summary>
		private bool mbIsFirstFrametoDisp = true;

		/// <summary>
		/// Fourteen entries, filled by createIsoMinArray and bound as the data source of cmMinIso
		/// in the constructor.
		/// </summary>
		private IsoMin[] objIsoMin = new IsoMin[14];

		/// <summary>
		/// Starts at 5 MiB; allocateMemoryForDecoding raises it to 15 MiB for the listed camera
		/// brands or megapixel cameras and uses it as the byte size of the display and thumbnail
		/// buffers.
		/// </summary>
		long mBMPMemoryAllocSize = 5 * 1024 * 1024;

		private int mfFishEyeViewMode = 1;
		private float mfFishEyeZoom = .5f;
		/// <summary>
		/// The source and destination sizes below go to LS_CalculateSerializedBitmapSize at 24 bits
		/// per pixel to size the fish-eye buffers.
		/// </summary>
		private int miMaxSourceWidth = 2700;
		private int miMaxSourceHeight = 1600;
		private int miDestWidth = 600;
		private int miDestHeight = 400;
		/// <summary>
		/// Handed to LS_Reset when playback stops.
		/// </summary>
		private int miUniqueIdForLS = -1;

		/// <summary>
		/// stopPlayback sets this back to true under the instance lock.
		/// </summary>
		private bool mbFirstFishEyeCall = true;

		private int miDownsampleWidth = 160;

		private ePTZType piPTZType = ePTZType.DIGITAL;
		private Rectangle mSrcRect = new Rectangle(0, 0, 0, 0);
		private Rectangle mDestRect = new Rectangle(0, 0, 0, 0);

		/// <summary>
		/// Default constructor
		/// </summary>
		public PelreTec() {
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// The playback threads call showStatus and other control members directly; with this
			// false, the cross-thread access check that would otherwise throw under a debugger is
			// skipped.
			CheckForIllegalCrossThreadCalls = false;
			lblTime.Dock = DockStyle.Top;
			mPBConnectionProgress.SendToBack();
			// The lock objects are created before any thread starts; showVideo and stopPlayback
			// both pulse waiters on mOImageSync.
			mOImageSync = new object();
			mOImageSync1 = new object();
			mOLiveImgSync = new object();
			mOSecSync = new object();
			mExportVideoSync = new object();
			mbWasPreviouslyStarted = false;
			mRRandom = new Random();
			resizeComponents();
			// The control and the thumbnail share the same handlers, which tell them apart by
			// comparing sender with this or mPicThumbNail.
			MouseEnter += handleMouseEnter;
			MouseWheel += handleWheelScrolled;
			MouseUp += handleMouseUp;
			MouseDown += handleMouseDown;
			MouseMove += handleMouseMove;

			mPicThumbNail.MouseUp += handleMouseUp;
			mPicThumbNail.MouseDown += handleMouseDown;
			mPicThumbNail.MouseMove += handleMouseMove;
			// With these styles the control skips erasing its background and does all its own
			// painting, as frames are drawn straight onto it.
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.Opaque, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			UpdateStyles();

			Encrypted = false;
			mbMouseWasDragged = false;
			PTZType = ePTZType.DIGITAL;
			// The property is read back; the thumbnail is hidden only if it does not report
			// DIGITAL.
			if (ePTZType.DIGITAL != PTZType) {
				showThumbnail(false);
			}
			// Both Graphics objects live as long as the control and are used by the mouse handlers
			// to draw directly on screen.
			mGPlaybackGraphics = CreateGraphics();
			mGThumbnailGraphics = mPicThumbNail.CreateGraphics();
			mGThumbnailGraphics.CompositingQuality = CompositingQuality.HighSpeed;
			mGThumbnailGraphics.SmoothingMode = SmoothingMode.HighSpeed;
			mPDragRectPen = new Pen(new HatchBrush(HatchStyle.DottedDiamond, Color.Red, Color.White), 2.0f);
			mPThumbnailMarkRectPen = new Pen(new SolidBrush(Color.Red), 1.0f);
			// Runs every 500 ms on a thread-pool thread once started; it is only created here.
			TimerPTZ = new System.Timers.Timer(500);
			TimerPTZ.Elapsed += TimerPTZ_Tick;
			// Used instead of Height as the vertical scale when mapping thumbnail clicks and
			// source rectangles.
			iDrawAreaHeight = Height;
			// The hour and minute combos must list 24 and 60 entries in order, or these
			// SelectedIndex assignments throw ArgumentOutOfRangeException.
			cmbHour.SelectedIndex = DateTime.Now.Hour;
			cmbMin.SelectedIndex = DateTime.Now.Minute;
			lblStartAt.Text = "From: " + dtTimePickStartDate.Value.ToString();
			cmMinIso.SelectedIndex = 0;
			cmbSpeed.SelectedIndex = 1;
			panelToolBar.Height = panelTop.Height;
			// The array is filled before it is bound; DisplayMember and ValueMember name
			// properties of IsoMin.
			createIsoMinArray();
			cmMinIso.DataSource = objIsoMin;
			cmMinIso.DisplayMember = "DisplayMem";
			cmMinIso.ValueMember = "ValueMem";
		}

		/// <summary>
		/// The non-sync path hands mdtEndTime to containerMgr when showVideo runs, so the end time
		/// must be set before that call to apply.
		/// </summary>
		public void setEndTime(DateTime pdtEndTime) {
			mdtEndTime = pdtEndTime;
			mbEndTimeSet = true;
		}

		/// <summary>
		/// Enables playback of video in specified channel
		/// </summary>
		/// <param name="piYear">Year value in [YYYY] format</param>
		/// <param name="piMonth">Month value in [MM] format</param>
		/// <param name="piDay">Day value in [DD] format</param>
		/// <param name="piHour">Hour value in [HH] format</param>
		/// <param name="piMin">Minute value in [MM] format </param>
		/// <param name="piStartSec">Start second (default 0) in [SS] format</param>
		[MethodImpl(MethodImplOptions.Synchronized)]
		public void showVideo(int piYear, int piMonth, int piDay, int piHour, int piMin, int piStartSec) {
			// A second call first stops the earlier run and its threads.
			if (mbWasPreviouslyStarted) {
				stopPlayback();
			}
			// The buttons are enabled before the server is reached, so they stay enabled when a
			// later check returns early.
			btnPause.Enabled = true;
			btnStop.Enabled = true;
			btnSync.Enabled = true;
			if ((ZerverIP != null) && (ZerverIP != "")) {
				DateTime dtNvrCurrTime;
				try {
					// Reads the server's current time; a network or parse failure logs, shows a
					// status and returns before any playback state changes.
					mObjCgiCtrl = new VZCGIControl(ZerverIP);
					mObjCgiCtrl.USERNAME = UserName;
					mObjCgiCtrl.PASSWORD = Password;
					String strNvrCurrTime = mObjCgiCtrl.getZerverTime(0);
					dtNvrCurrTime = DateTime.Parse(strNvrCurrTime);
				} catch (Exception excep) {
					logError("showVideo: " + excep.ToString());
					showStatus("Unable to contact Nvr: " + ZerverIP + ", Please Try again");
					return;
				}
				try {
					// Bad date parts throw and end the call. The offset is in ticks and is
					// subtracted, so an offset of 36,000,000,000 ticks moves the fetch time one
					// hour earlier.
					mdtCurrFetchTime = new DateTime(piYear, piMonth, piDay, piHour, piMin, piStartSec);
					if (mlNvrTimeOffset != 0) {
						mdtCurrFetchTime = mdtCurrFetchTime.AddTicks(-1 * mlNvrTimeOffset);
					}
				} catch (Exception e) {
					showError("Not a valid time format");
					return;
				}
				// Server time at or before the fetch time is refused: server 10:00:00 against a
				// request for 10:00:00 gives CompareTo 0 and returns, while 09:59:59 is accepted.
				// A server year of 1900 or earlier skips the check.
				if (dtNvrCurrTime.Year > 1900 && dtNvrCurrTime.CompareTo(mdtCurrFetchTime) < 1) {
					showStatus("Playback Start time should be less than the Current Nvr time: " + dtNvrCurrTime.ToString());
					return;
				}
				// Passing false also allocates the fish-eye buffers when that library is loaded.
				allocateMemoryForDecoding(false);
				mbWasPreviouslyStarted = true;
				mbEndTimeReached = false;
				btnPrint.Enabled = true;
				FORWARD = true;
				// Raises the per-host connection cap for this server to 64, so requests from the
				// several fetch threads are not queued behind the small default limit.
				mServicePoint = ServicePointManager.FindServicePoint(new Uri(CommonLib.ProtocolPrefix + ZerverIP));

				mServicePoint.ConnectionLimit = 64;
				// The date picker and the hour and minute combos are moved to the requested start
				// so the UI shows the running position.
				dtTimePickStartDate.Value = mdtCurrFetchTime;
				cmbHour.SelectedIndex = piHour;
				cmbMin.SelectedIndex = piMin;
				cmbHourIso.SelectedIndex = cmbHour.SelectedIndex;
				cmbMinIso.SelectedIndex = cmbMin.SelectedIndex;
				miYear = piYear;
				miMonth = piMonth;
				miDay = piDay;
				miHour = piHour;
				miMin = piMin;
				miStartSec = piStartSec;
				mbIsFirstFrametoDisp = true;
				mbImageAvailable = false;
				bDirectionChanged = false;

				// A new display thread starts only when no earlier one is alive. Otherwise the old
				// thread is woken so it can exit, and this call returns and is made again from the
				// message loop: the old thread needs this lock and the UI thread to get to its exit.
				if ((mTDisplayThread == null) || bIsDisplayThreadAlive.Equals(false)) {
					bAbortDisplayThread = false;
				} else {
					showStatus("Stopping previous video...Please try again momentarily");
					lock (mOImageSync) {
						Monitor.PulseAll(mOImageSync);// Singal that DisplayThread should stop waiting because the communication has been cont
					}
					if (mobjContainerMgr != null)
						mobjContainerMgr.pulseFetchSync();
					BeginInvoke(new MethodInvoker(delegate { showVideo(piYear, piMonth, piDay, piHour, piMin, piStartSec); }));
					return;
				}

				//construct the url to call in the Nvr
				msUrl = CommonLib.ProtocolPrefix + psZerverIP + "/vz-cgi/imageSequenceSearch?camIndex=" + piCamIndex +
								"&fpsLimit=" + FPSLimit;

				// Each start resets the zoom to full view and the thumbnail marker to cover the
				// whole thumbnail, from (0,0) to (width-1, height-1).
				mfDZoomValue = 0;
				mfThumbnailMarkTLX = mfThumbnailMarkTLY = 0;
				mfThumbnailMarkBRX = mPicThumbNail.Width - 1;
				mfThumbnailMarkBRY = mPicThumbNail.Height - 1;

				// SyncPlayback chooses between the two fetch and display thread pairs;
				// stopPlayback handles both paths separately.
				bool bSync = SyncPlayback;
				if (bSync.Equals(true)) {
					//Start FetchSync Thread
					mTFetchSyncThread = new Thread(fetchSyncVideoThread);
					mTFetchSyncThread.Name = "fetchSyncVideoThread";
					mTFetchSyncThread.Start();

					//Start DisplaySync Thread
					mTDispSyncThread = new Thread(displaySyncVideoThread);
					mTDispSyncThread.Name = "displaySyncVideoThread";
					mTDispSyncThread.Start();

					bPlayingVideo = true;
				} else {
					// Built before the display thread starts; stopPlayback later uses it to wake
					// the fetch side and to clear its buffers.
					mobjContainerMgr = new containerMgr(this, ZerverIP, UserName, Password, CamIndex, FPSLimit, mdtCurrFetchTime, mdtEndTime, FORWARD);

					mTDisplayThread = new Thread(dispVideoMultiBuffThread);
					mTDisplayThread.Name = "dispVideoMultiBuffThread";
					mTDisplayThread.Start();
					bPlayingVideo = true;
				}

				// Live video adds three more threads, which stopPlayback aborts first.
				if (SHOWLIVEVIDEO.Equals(true)) {
					mTFetchLiveThread = new Thread(fetchLiveVideoThread);
					mTFetchLiveThread.Name = "fetchLiveVideoThread";
					mTFetchLiveThread.Start();

					mTDispLiveThread = new Thread(displayLiveVideoThread);
					mTDispLiveThread.Name = "displayLiveVideoThread";
					mTDispLiveThread.Start();

					mTTouchLiveUIDThread = new Thread(touchLiveUID);
					mTTouchLiveUIDThread.Name = "touchLiveUID";
					mTTouchLiveUIDThread.Start();
				}
			} else {
				showStatus("No Camera Loaded");
			}
		}

		/// <summary>
		/// Returns true only for a non-null thread with none of the listed states; a thread blocked
		/// in Monitor.Wait or Sleep is in WaitSleepJoin and counts as not running.
		/// </summary>
		private bool isThreadRunning(Thread t) {
			bool bIsRunning = false;
			if ((t != null) && ((t.ThreadState & (ThreadState.Unstarted | ThreadState.Stopped |
													ThreadState.WaitSleepJoin | ThreadState.AbortRequested |
													ThreadState.Aborted)) == 0)) {
				bIsRunning = true;
			}
			return bIsRunning;
		}

		private void allocateMemoryForDecoding(bool bFromImgAcclProp) {
			// A null or empty brand keeps whatever size was set before; the brand test is a
			// substring match.
			if (CameraBrand != null && !CameraBrand.Equals("")) {
				if (CameraBrand.IndexOf(ARECONT) >= 0 || CameraBrand.IndexOf(IQEYE) >= 0 ||
					CameraBrand.IndexOf(VZ_DEMO_CAM) >= 0 || MegaPixelCamera.Equals(true)) {
					mBMPMemoryAllocSize = 15 * 1024 * 1024;
				} else {
					mBMPMemoryAllocSize = 5 * 1024 * 1024;
				}
			}
			// With image acceleration on, both buffers are replaced with new arrays on every call.
			if (UseImgAccl.Equals(true)) {
				mDispVideoBMPBytes = new byte[mBMPMemoryAllocSize];
				mThumnailBMPBytes = new byte[mBMPMemoryAllocSize];
			}
			// Calls made for the image-acceleration property pass true and skip the fish-eye
			// buffers.
			if (bFromImgAcclProp.Equals(false) && mbLoadFishEyeLib) {
				// The source buffer is made once and kept across runs, while the destination
				// buffers are rebuilt here and set to null by stopPlayback.
				if (mSrcBMPBytesSerial == null)
					mSrcBMPBytesSerial = new byte[LS_CalculateSerializedBitmapSize(miMaxSourceHeight, miMaxSourceWidth, 24)];
				mDestBMPBytesSerial = new byte[LS_CalculateSerializedBitmapSize(miDestWidth, miDestHeight, 24)];
				// BMPFILE_HEADERLEN extra bytes leave room for a bitmap file header ahead of the
				// pixel data.
				mDoDispVideoDestBMPBytes = new byte[LS_CalculateSerializedBitmapSize(miDestWidth, miDestHeight, 24) +
													BMPFILE_HEADERLEN];
			}
		}
		#region Playback
		[MethodImpl(MethodImplOptions.Synchronized)]
		public void startLiveVideoInThumbnail() {
			// Resets zoom and marker the same way showVideo does, then starts the live display and
			// fetch threads without stopping any that already run.
			mfDZoomValue = 0;
			mfThumbnailMarkTLX = mfThumbnailMarkTLY = 0;
			mfThumbnailMarkBRX = mPicThumbNail.Width - 1;
			mfThumbnailMarkBRY = mPicThumbNail.Height - 1;
			if (SHOWLIVEVIDEO.Equals(true) && (ZerverIP != null) && (ZerverIP != "")) {
				mTDispLiveThread = new Thread(displayLiveVideoThread);
				mTDispLiveThread.Start();

				mTFetchLiveThread = new Thread(fetchLiveVideoThread);
				mTFetchLiveThread.Start();
			}
		}

		[MethodImpl(MethodImplOptions.Synchronized)]
		public void stopPlayback() {
			// Each thread is stopped in its own try, so a failure on one is logged and the later
			// steps still run.
			try {
				setDebugText("");

				try {
					// The live threads are ended with Thread.Abort before killLiveMJPG runs.
					if (mTTouchLiveUIDThread != null)
						mTTouchLiveUIDThread.Abort();
				} catch (Exception excep) {
					logError("stopPlayback - mTTouchLiveUIDThread " + excep.ToString());
				}

				try {
					if (mTDispLiveThread != null)
						mTDispLiveThread.Abort();
				} catch (Exception excep) {
					logError("stopPlayback - mTDispLiveThread:" + excep.ToString());
				}

				try {
					if (mTFetchLiveThread != null)
						mTFetchLiveThread.Abort();
				} catch (Exception excep) {
					logError("stopPlayback - mTFetchLiveThread:" + excep.ToString());
				}

				killLiveMJPG();

				//Stop the SYNC Threads
				try {
					// The buffer and the flags are reset before the sync display thread is
					// aborted.
					if (mTDispSyncThread != null) {
						alDisplayBuffer.Clear();
						PAUSE = false;
						bPlayingVideo = false;
						CANDISPSEC = false;
						FIN_DISP_SEC = false;
						mTDispSyncThread.Abort();
					}

				} catch (Exception ex) {
					logError("stopPlayback - mTDispSyncThread:" + ex.ToString());
				}

				try {
					if (mTFetchSyncThread != null) {
						mTFetchSyncThread.Abort();
						alFetchBuffer.Clear();
					}
				} catch (Exception ex) {
					logError("stopPlayback - mTFetchSyncThread:" + ex.ToString());
				}
				//Stop the Heterogenous Threads
				try {
					// The multi-buffer display thread is not aborted: bAbortDisplayThread is set,
					// waiters on mOImageSync and the fetch side are woken, and a 200 ms sleep
					// gives the thread time to reach its exit.
					if (mTDisplayThread != null) {
						PAUSE = false;
						bPlayingVideo = false;
						alDisplayBuffer.Clear();
						bAbortDisplayThread = true;
						lock (mOImageSync) {
							Monitor.PulseAll(mOImageSync);// Singal that  mTDisplayThread Thread should stop waiting
						}
						if (mobjContainerMgr != null)
							mobjContainerMgr.pulseFetchSync();

						Thread.Sleep(200);
					}
				} catch (Exception excep) {
					logError("stopPlayback - mTDisplayThread:" + excep.ToString());
				}

				try {
					// Buffers are cleared before the reference is dropped; the next non-sync
					// showVideo builds a new containerMgr.
					if (mobjContainerMgr != null) {
						mobjContainerMgr.clearBuffers();
						mobjContainerMgr = null;
					}
				} catch (Exception excep) {
					logError("stopPlayback - disposeCtrMgr:" + excep.ToString());
				}

				// clean up the references in Fish eye lib
				lock (this) {
					mDispVideoBMPBytes = null;
					if (mbLoadFishEyeLib) {
						LS_Reset(miUniqueIdForLS);
						mDestBMPBytesSerial = null;
						mDoDispVideoDestBMPBytes = null;
					}
					mbFirstFishEyeCall = true;
				}
				// allocateMemoryForDecoding creates the thumbnail buffer again when image
				// acceleration is on.
				mThumnailBMPBytes = null;

				mbWasPreviouslyStarted = false;
				btnSync.Enabled = false;
				// showVideo clears mbEndTimeReached, so the end-time message shows only when a run
				// hit its end time.
				if (mbEndTimeReached) {
					showStatus("End Time Reached");
				} else {
					showStatus("Ready");
				}
				if (Visible.Equals(true))
					setStatusBarText(STOPPED);
				btnPrint.Enabled = false;
				showThumbnail(false);
			} catch (Exception excep) {
				logError("stopPlayback - " + excep.ToString());
			}
		}

		[MethodImpl(MethodImplOptions.Synchronized)]
		public Bitmap getCurrentDispFrame(ref DateTime dtCurrDispTime) {
			Bitmap bmpDispImage = null;
			try {
				if (mBMImageBuffer != null) {
					Image oImageDisplayBuffer = mBMImageBuffer;
					Graphics g = Graphics.FromImage(oImageDisplayBuffer);
					g.DrawString(CameraName, mAlertFont, mAlertBrush, new PointF(Left, mBMImageBuffer.Height - MEANVALUE), mDrawFormat);
					g.DrawString(CURR_DISP_TIME.ToString(), mAlertFont, mAlertBrush, new PointF(Left, mBMImageBuffer.Height - 25), mDrawFormat);

					dtCurrDispTime = CURR_DISP_TIME;
					bmpDispImage = new Bitmap(oImageDisplayBuffer);
					g.Dispose();

				}
			} catch (Exception excep) {
				logError("getCurrentDispFrame:" + excep.ToString());
			}
			return bmpDispImage;
		}

		/// <summary>
		/// Moves the zoom window by the click's offset from its center, so the window centers on
		/// the clicked thumbnail point.
		/// </summary>
		private void setThumbnailMarkerCenterAt(int ipX, int ipY) {
			Point pDisplacement = getThumbnailClickPointDisplacement(new Point(ipX, ipY));
			moveDZoomWindowBy(pDisplacement.X, pDisplacement.Y);
		}

		/// <summary>
		/// Scales the thumbnail point up to control coordinates and subtracts the zoom center. With
		/// a control 600 wide and a thumbnail 120 wide, a click at x=60 maps to 300; with the zoom
		/// center at 200 the displacement is 100.
		/// </summary>
		private Point getThumbnailClickPointDisplacement(Point ipPoint) {
			Point pDisplacement;
			float fDZoomCurrCenterX = mfDZoomRectTLX + mfDZoomRectWidth / 2;
			float fDZoomCurrCenterY = mfDZoomRectTLY + mfDZoomRectHeight / 2;
			float fThumbnailClickX = (float)ipPoint.X * this.Width / mPicThumbNail.Width;
			float fThumbnailClickY = (float)ipPoint.Y * iDrawAreaHeight / mPicThumbNail.Height;
			pDisplacement = new Point((int)(fThumbnailClickX - fDZoomCurrCenterX), (int)(fThumbnailClickY - fDZoomCurrCenterY));
			return pDisplacement;
		}

		/// <summary>
		/// Clamps the left edge to between 0 and Width minus the window width, then sets the
		/// thumbnail marker at one fifth scale, inset by 1 px. Left edge 100 with width 300 gives
		/// marker edges 21 and 79; the right edge is capped at thumbnail width - 1.
		/// </summary>
		private void setDZoomTLX(float ipVal) {
			float fMaxPossibleTLX = this.Width - mfDZoomRectWidth;
			mfDZoomRectTLX = ipVal;
			if (mfDZoomRectTLX < 0) {
				mfDZoomRectTLX = 0;
			}
			if (mfDZoomRectTLX > fMaxPossibleTLX) {
				mfDZoomRectTLX = fMaxPossibleTLX;
			}
			mfThumbnailMarkTLX = mfDZoomRectTLX / 5 + 1;
			mfThumbnailMarkBRX = (mfDZoomRectTLX + mfDZoomRectWidth) / 5 - 1;
			if (mfThumbnailMarkBRX >= mPicThumbNail.Width) {
				mfThumbnailMarkBRX = mPicThumbNail.Width - 1;
			}
		}

		/// <summary>
		/// Same clamping and fifth-scale marker as setDZoomTLX, applied to the vertical axis
		/// against Height.
		/// </summary>
		private void setDZoomTLY(float ipVal) {
			float fMaxPossibleTLY = this.Height - mfDZoomRectHeight;
			mfDZoomRectTLY = ipVal;
			if (mfDZoomRectTLY < 0) {
				mfDZoomRectTLY = 0;
			}
			if (mfDZoomRectTLY > fMaxPossibleTLY) {
				mfDZoomRectTLY = fMaxPossibleTLY;
			}
			mfThumbnailMarkTLY = mfDZoomRectTLY / 5 + 1;
			mfThumbnailMarkBRY = (mfDZoomRectTLY + mfDZoomRectHeight) / 5 - 1;
			if (mfThumbnailMarkBRY >= mPicThumbNail.Height) {
				mfThumbnailMarkBRY = mPicThumbNail.Height - 1;
			}
		}

		/// <summary>
		/// Moves the window relative to where it is; the setters clamp, so a large displacement
		/// pins the window to an edge.
		/// </summary>
		private void moveDZoomWindowBy(float xDisp, float yDisp) {
			setDZoomTLX(mfDZoomRectTLX + xDisp);
			setDZoomTLY(mfDZoomRectTLY + yDisp);
		}

		/// <summary>
		/// The top-left corner is the center minus half the zoomed size; corners off either edge
		/// are pulled back to 0 or to the largest valid position.
		/// </summary>
		private void setDZoomCenterAt(int ipCenterX, int ipCenterY) {
			if (ePTZType.DIGITAL == PTZType) {
				float fTLX = ipCenterX - convertToZoomSpaceValue(this.Width, mfDZoomValue) / 2;
				float fTLY = ipCenterY - convertToZoomSpaceValue(this.Height, mfDZoomValue) / 2;
				float fMaxPossibleTLX = this.Width - mfDZoomRectWidth;
				float fMaxPossibleTLY = this.Height - mfDZoomRectHeight;

				//TLX
				if ((fTLX > 0) && (fTLX < fMaxPossibleTLX)) {
					setDZoomTLX(fTLX);
				} else if (fTLX < 0) {
					setDZoomTLX(0);
				} else if (fTLX > fMaxPossibleTLX) {
					setDZoomTLX(fMaxPossibleTLX);
				}

				//TLY
				if ((fTLY > 0) && (fTLY < fMaxPossibleTLY)) {
					setDZoomTLY(fTLY);
				} else if (fTLY < 0) {
					setDZoomTLY(0);
				} else if (fTLY > fMaxPossibleTLY) {
					setDZoomTLY(fMaxPossibleTLY);
				}
			}
		}

		/// <summary>
		/// The value is not checked here; setDigitalZoomValue clamps it to 0..500.
		/// </summary>
		private void increaseDZoom(int ipIncrement) {
			setDigitalZoomValue(mfDZoomValue + ipIncrement);
		}

		private float convertToRealWorldValue(float ipVal, float factor) {
			float fRealWorldVal = ipVal * (100 + factor) / 100;
			return fRealWorldVal;
		}

		/// <summary>
		/// Divides by (100 + factor)/100, so width 600 at zoom 50 becomes 400, and zoom 0 leaves
		/// the value unchanged.
		/// </summary>
		private float convertToZoomSpaceValue(float ipVal, float factor) {
			float fZoomSpaceVal = ipVal / ((100 + factor) / 100);
			return fZoomSpaceVal;
		}

		/// <summary>
		/// Zero or less returns to full view at the origin. Above 500 is clamped, leaving a window
		/// one sixth of the control. Otherwise the center is kept: control 600x400 going from zoom
		/// 0 to 50 gives a 400x266.7 window at (100, 66.7).
		/// </summary>
		private void setDigitalZoomValue(float ipDigitalZoomValue) {
			if (0 >= ipDigitalZoomValue) {
				mfDZoomRectWidth = this.Width;
				mfDZoomRectHeight = this.Height;
				mfDZoomValue = 0;
				setDZoomTLX(0);
				setDZoomTLY(0);
			} else {
				if (500 < ipDigitalZoomValue) {
					ipDigitalZoomValue = 500;
				}
				float fDZoomCurrCenterX = mfDZoomRectTLX + mfDZoomRectWidth / 2;
				float fDZoomCurrCenterY = mfDZoomRectTLY + mfDZoomRectHeight / 2;
				mfDZoomRectWidth = convertToZoomSpaceValue(this.Width, ipDigitalZoomValue);
				mfDZoomRectHeight = convertToZoomSpaceValue(this.Height, ipDigitalZoomValue);
				setDZoomTLX(fDZoomCurrCenterX - mfDZoomRectWidth / 2);
				setDZoomTLY(fDZoomCurrCenterY - mfDZoomRectHeight / 2);
				mfDZoomValue = ipDigitalZoomValue;
			}
		}

		/// <summary>
		/// Returns true only for 200, 301 or 302. Error statuses make GetResponse throw
		/// WebException, which returns false, and redirects are followed unless bAllowAutoRedirect
		/// is false. iTimeout is in milliseconds.
		/// </summary>
		private bool makeHttpRequest(string fullUrl, bool bAllowAutoRedirect, int iTimeout) {
			HttpWebRequest webReq = null;
			HttpWebResponse webStatus = null;

			try {
				webReq = (HttpWebRequest)WebRequest.Create(fullUrl);
				webReq.AllowAutoRedirect = bAllowAutoRedirect;
				webReq.PreAuthenticate = true;
				NetworkCredential myNetworkCredential = new NetworkCredential(UserName, Password);
				webReq.Credentials = myNetworkCredential;
				webReq.Timeout = iTimeout;
				try {
					webStatus = (HttpWebResponse)webReq.GetResponse();
					switch (webStatus.StatusCode) {
						case HttpStatusCode.OK:
						case HttpStatusCode.MovedPermanently:
						case HttpStatusCode.Found:
							return true;
						default:
							return false;
					}
				} catch (WebException webex) {
					//handle Redundant connection. Connection already closed
					webReq.Abort();
					logError("makeHTTPREQUEST-webex - " + webex.ToString() + "\n" + webex.Response);
					webReq = null;
					webStatus = null;
					return false;
				} finally {
					// The finally closes the response even after the switch has returned.
					if (webStatus != null) {
						webStatus.Close();
					}
				}
			} catch (NullReferenceException errorCapture) {
				logError("makeHTTPREQUEST - URL requested: " + fullUrl + "\n" + errorCapture.ToString());
				return false;
			} catch (ThreadAbortException) {
				if (webReq != null)
					webReq.Abort();
				webReq = null;
				webStatus = null;
				return false;
			} catch (Exception excep) {
				if (webReq != null) {
					webReq.Abort();
				}
				logError("makeHTTPREQUEST-Exception- " + excep.ToString());
				return false;
			}
		}


		#endregion

		#region Mouse Event Handling

		private void handleMouseMove(object sender, MouseEventArgs e) {
			// Acts only for non-fish-eye cameras, on a left-button drag with no modifier keys.
			if ((0 == FishEyeCam) && (MouseButtons.Left == e.Button) && (Keys.None == (ModifierKeys))) {
				if ((ePTZType.DIGITAL == PTZType) && sender.Equals(mPicThumbNail)) {
					mPicThumbNail.Cursor = Cursors.SizeAll;
					setThumbnailMarkerCenterAt(e.X, e.Y);
				} else if (sender.Equals(this)) {
					this.Cursor = Cursors.Cross;
					mbMouseWasDragged = true;
					miDragEndX = e.X;
					miDragEndY = e.Y;
					// The frame and the selection rectangle are redrawn by hand only while
					// playback is paused.
					bool bShowLive = PAUSE;
					if ((bShowLive.Equals(true)) && (ePTZType.DIGITAL == PTZType)) {
						Rectangle rSrcRect = new Rectangle(0, 0, 0, 0);
						Rectangle rDestRect = new Rectangle(0, 0, 0, 0);
						// The zoom window in control coordinates is scaled into bitmap pixels in
						// integer math: bitmap 1200 wide, control 600 and left edge 100 give a
						// source X of 200. At zoom 0 both rectangles stay empty.
						if (0 < mfDZoomValue) {
							rSrcRect.X = (int)mfDZoomRectTLX * mBMImageBuffer.Width / this.Width;
							rSrcRect.Y = (int)mfDZoomRectTLY * mBMImageBuffer.Height / iDrawAreaHeight;
							rSrcRect.Width = (int)mfDZoomRectWidth * mBMImageBuffer.Width / this.Width;
							rSrcRect.Height = (int)mfDZoomRectHeight * mBMImageBuffer.Height / iDrawAreaHeight;
							rDestRect.X = 0;
							rDestRect.Y = 0;
							rDestRect.Width = this.Width;
							rDestRect.Height = iDrawAreaHeight;
						}
						mGPlaybackGraphics.DrawImage(mBMImageBuffer, rDestRect, rSrcRect, GraphicsUnit.Pixel);
						// Ordering the drag corners gives a positive width and height whichever
						// way the mouse moves.
						int iRectTLX = (miDragStartX < miDragEndX) ? miDragStartX : miDragEndX;
						int iRectTLY = (miDragStartY < miDragEndY) ? miDragStartY : miDragEndY;
						int iRectBRX = (miDragStartX > miDragEndX) ? miDragStartX : miDragEndX;
						int iRectBRY = (miDragStartY > miDragEndY) ? miDragStartY : miDragEndY;

						mGPlaybackGraphics.DrawRectangle(mPDragRectPen, iRectTLX, iRectTLY, iRectBRX - iRectTLX, iRectBRY - iRectTLY);
						bool bLive = SHOWLIVEVIDEO;
						// The thumbnail is repainted with the marker only when live video is not
						// being shown.
						if (bLive.Equals(false) && (mPicThumbNail != null) && (mGThumbnailGraphics != null) &&
							(ePTZType.DIGITAL == PTZType)) {
							mGThumbnailGraphics.DrawImage(mBMImageBuffer, 0, 0, mPicThumbNail.Width, mPicThumbNail.Height);
							mGThumbnailGraphics.DrawRectangle(mPThumbnailMarkRectPen, mfThumbnailMarkTLX, mfThumbnailMarkTLY, mfThumbnailMarkBRX - mfThumbnailMarkTLX, mfThumbnailMarkBRY - mfThumbnailMarkTLY);
						}
					}
				}
			}
		}

		/// <summary>
		/// Left and right buttons step the zoom by +5 and -5 and return. Only a wheel delta of
		/// exactly +120 or -120 (one notch) steps the zoom; other deltas such as 240 are ignored.
		/// </summary>
		private void handleZoom(MouseEventArgs e) {
			if (ePTZType.DIGITAL == PTZType) {
				switch (e.Button) {
					case MouseButtons.Left:
						showThumbnail(true);
						increaseDZoom(5);
						return;
					case MouseButtons.Right:
						increaseDZoom(-5);
						return;
				}
				switch (e.Delta) {
					case -1 * 120:
						increaseDZoom(-5);
						break;
					case 120:
						increaseDZoom(5);
						showThumbnail(true);
						break;
				}
			}
		}

		private void handleZoomToFit(MouseEventArgs e) {
			Cursor = Cursors.WaitCursor;
			// The drag is ordered into a rectangle and clamped into the control; negative values
			// become 1, not 0.
			int iRectTLX = (miDragStartX < miDragEndX) ? miDragStartX : miDragEndX;
			int iRectTLY = (miDragStartY < miDragEndY) ? miDragStartY : miDragEndY;
			int iRectBRX = (miDragStartX > miDragEndX) ? miDragStartX : miDragEndX;
			int iRectBRY = (miDragStartY > miDragEndY) ? miDragStartY : miDragEndY;
			if (ePTZType.DIGITAL == PTZType) {
				if (iRectTLX < 0) {
					iRectTLX = 1;
				}
				if (iRectBRX < 0) {
					iRectBRX = 1;
				}
				if (iRectTLX > this.Width) {
					iRectTLX = this.Width;
				}
				if (iRectBRX > this.Width) {
					iRectBRX = this.Width;
				}
				if (iRectTLY < 0) {
					iRectTLY = 1;
				}
				if (iRectBRY < 0) {
					iRectBRY = 1;
				}
				if (iRectTLY > this.Height) {
					iRectTLY = this.Height;
				}
				if (iRectBRY > this.Height) {
					iRectBRY = this.Height;
				}
				int percentX, percentY;
				// The percent is how much smaller the drag is than the control: width 600 with a
				// 150 px drag gives 75, height 400 with a 200 px drag gives 50. The smaller value,
				// 50, is used and capped at MEANVALUE.
				int iCurrDragWidth = iRectBRX - iRectTLX;
				percentX = (this.Width - iCurrDragWidth) * 100 / this.Width;
				int iCurrDragHeight = iRectBRY - iRectTLY;
				percentY = (this.Height - iCurrDragHeight) * 100 / this.Height;
				// A drag under 3 px in both directions changes nothing.
				if (iCurrDragWidth < 3 && iCurrDragHeight < 3) {
					return;
				}
				int percentToUse = (percentX < percentY) ? percentX : percentY;
				if (percentToUse > MEANVALUE) {
					percentToUse = MEANVALUE;
				}
				// The new center is the current center, moved by the drag center's offset from the
				// control's middle converted into zoom space. The zoom is applied first, then the
				// window is centered there.
				float fCenterXofDrag = iRectTLX + (iRectBRX - iRectTLX) / 2;
				float fCenterYofDrag = iRectTLY + (iRectBRY - iRectTLY) / 2;
				float fDZoomCurrCenterX = mfDZoomRectTLX + mfDZoomRectWidth / 2.0f;
				float fDZoomCurrCenterY = mfDZoomRectTLY + mfDZoomRectHeight / 2.0f;
				fDZoomCurrCenterX = (fDZoomCurrCenterX - convertToZoomSpaceValue(this.Width / 2 -
															fCenterXofDrag, mfDZoomValue));
				fDZoomCurrCenterY = (fDZoomCurrCenterY - convertToZoomSpaceValue(this.Height / 2 -
															fCenterYofDrag, mfDZoomValue));
				setDigitalZoomValue(mfDZoomValue + percentToUse);
				setDZoomCenterAt((int)fDZoomCurrCenterX, (int)fDZoomCurrCenterY);
			}
			Cursor = Cursors.Hand;
		}

		/// <summary>
		/// A left click on the main area recenters the view on the click point, with its offset
		/// from the middle scaled by the current zoom. On the thumbnail it centers the marker on
		/// the click.
		/// </summary>
		private void handlePanTilt(object sender, MouseEventArgs e) {
			if ((MouseButtons.Left == e.Button) && (ePTZType.DIGITAL == PTZType)) {
				if (sender.Equals(mPicThumbNail)) {
					setThumbnailMarkerCenterAt(e.X, e.Y);
				} else {
					float fDZoomCurrCenterX = mfDZoomRectTLX + mfDZoomRectWidth / 2.0f;
					float fDZoomCurrCenterY = mfDZoomRectTLY + mfDZoomRectHeight / 2.0f;
					fDZoomCurrCenterX = (fDZoomCurrCenterX - convertToZoomSpaceValue(this.Width / 2 -
													e.X, mfDZoomValue));
					fDZoomCurrCenterY = (fDZoomCurrCenterY - convertToZoomSpaceValue(this.Height / 2 -
													e.Y, mfDZoomValue));
					setDZoomCenterAt((int)fDZoomCurrCenterX, (int)fDZoomCurrCenterY);
				}
			}
		}

		/// <summary>
		/// Method to handle the mouse down. This event will be raised whenever the user
		/// presses mouse button down
		/// </summary>
		/// <param name="sender">Represents the control on which mouse button was pressed</param>
		/// <param name="e">contains other event information</param>
		private void handleMouseDown(object sender, MouseEventArgs e) {
			// Only left presses on non-fish-eye cameras record a drag start, but every press is
			// passed on to PlaybackMouseDown subscribers.
			if (0 == FishEyeCam && MouseButtons.Left == e.Button) {
				miDragStartX = e.X;
				miDragStartY = e.Y;
			}
			if (PlaybackMouseDown != null)
				PlaybackMouseDown(this, e);
		}
		#endregion
	}
}
