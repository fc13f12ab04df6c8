/*
 * Sets up a playback control for one camera, carries out PTZ commands, moves status text onto the
 * UI thread and runs two threads that show a camera's live MJPEG stream in the thumbnail. The
 * fetch thread splits the multipart HTTP response into JPEG parts with readMultipartImage. It
 * stores the newest part under mOLiveImgSync and pulses that monitor. The display thread waits on
 * the same monitor, decodes the frame and draws it under lock(this), which resizing and the
 * playback display loop also take. Toolbar handlers only change flags such as PAUSE, FORWARD and
 * CURRSPEED, or call showVideo and stopPlayback. init creates mObjCgiCtrl, which optical PTZ and
 * killLiveMJPG need; the fetch thread makes its own only if it is still null.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using JaldeVan;
using static PelneMex.CommonLib;

namespace com.mivibex.Playback
{
	/// <summary>
	/// Public set-up for the hosts (024, 039), the status helpers, the live thumbnail threads, PTZ, the toolbar handlers and the events.
	/// </summary>
	public partial class PelreTec : System.Windows.Forms.UserControl
	{
		// Speeds as the display loop's case labels name them; the values are CURRSPEED's codes.
		private const PlaybackSpeed eSpeedHalf = PlaybackSpeed.SpeedSlow;
		private const PlaybackSpeed eSpeedNormal = PlaybackSpeed.SpeedNormal;
		private const PlaybackSpeed eSpeedDouble = PlaybackSpeed.Speed2x;
		private const PlaybackSpeed eSpeedTripal = PlaybackSpeed.Speed3x;
		private const PlaybackSpeed eSpeedQuad = PlaybackSpeed.Speed4x;
		private const PlaybackSpeed eSpeedQuintal = (PlaybackSpeed)SPEED5X;

		[System.ComponentModel.Category("Custom")]
		public event EventHandler onCustomMouseEnter;
		[System.ComponentModel.Category("Custom")]
		public event EventHandler onCustomMouseLeave;
		[System.ComponentModel.Category("Custom")]
		public event MouseEventHandler onCustomMouseClicked;
		/// <summary>
		/// Raised from the display thread once the end time is passed. Whether any handler is
		/// attached also decides whether that thread stops there.
		/// </summary>
		[System.ComponentModel.Category("Custom")]
		public event EndTimeReachedDelegate onEndTimeCustomReached;
		[System.ComponentModel.Category("Custom")]
		public event MouseEventHandler PlaybackMouseDown;

		/// <summary>
		/// Sets the camera this control plays back from and how it decodes.
		/// </summary>
		public void init(string pstrZerverIP, int piCamIndex, string pstrCameraName, string pstrCameraBrand, string pstrUserName,
			string pstrPassword, bool pbSyncPlayback, bool pbUseIpp, bool pbMegaPixelCamera, int piFishEyeCam, bool pbLoadFishEyeLib)
		{
			// A running playback is stopped first, so its threads are not left reading the camera
			// fields that are replaced below.
			if (mbWasPreviouslyStarted)
			{
				stopPlayback();
			}
			ZerverIP = pstrZerverIP;
			CamIndex = piCamIndex;
			CameraName = pstrCameraName;
			CameraBrand = pstrCameraBrand;
			UserName = pstrUserName;
			Password = pstrPassword;
			SyncPlayback = pbSyncPlayback;
			MegaPixelCamera = pbMegaPixelCamera;
			mLblStatus.Text = pstrCameraName;
			// This resets the alert overlay to red "ALERT" text, hidden. Clearing mbEndTimeSet
			// turns off the display loop's end-time check until an end time is set again.
			initAlertParams();
			mbEndTimeSet = false;
			try
			{
				// The fisheye library keeps one source record per control.
				if (pbLoadFishEyeLib && miUniqueIdForLS < 0)
				{
					// A negative id means no record yet. Once one is created, later init calls
					// keep the same id, even with pbLoadFishEyeLib false.
					miUniqueIdForLS = LS_CreateSourceRecord();
				}
				mbLoadFishEyeLib = pbLoadFishEyeLib;
			}
			catch (Exception e)
			{
				// If LS_CreateSourceRecord throws, the assignment to mbLoadFishEyeLib is skipped,
				// so it keeps its previous value.
				logError("init: " + e.ToString());
			}
			UseImgAccl = pbUseIpp;
			FishEyeCam = piFishEyeCam;
			// Every init makes a new CGI control for the new server, and the credentials are set
			// on it straight after.
			mObjCgiCtrl = new VZCGIControl(pstrZerverIP);
			mObjCgiCtrl.USERNAME = pstrUserName;
			mObjCgiCtrl.PASSWORD = pstrPassword;
		}

		/// <summary>
		/// The search panel and the play-controls panel are always shown opposite each other, and
		/// the toggle button appears only with the search panel.
		/// </summary>
		public void showButtons(bool pbShowHoverToolbar, bool pbSearchControls, bool pbLiveVideo, bool pbSync, bool pbISO, bool pbSnapshot, bool pbPrint)
		{
			btnLiveVideo.Visible = pbLiveVideo;
			btnSync.Visible = pbSync;
			btnISO.Visible = pbISO;
			btnViewSnapShots.Visible = pbSnapshot;
			panelPlayControls.Visible = !pbSearchControls;
			panelSearch.Visible = pbSearchControls;
			btnToggle.Visible = pbSearchControls;
			mbShowHoverToolbar = pbShowHoverToolbar;
			btnPrint.Visible = pbPrint;
		}

		/// <summary>
		/// The offset is in ticks of 100 ns, so one hour is 36,000,000,000 ticks.
		/// </summary>
		public void setVZTimeOffset(long plOffsetInTicks)
		{
			mlNvrTimeOffset = plOffsetInTicks;
		}

		/// <summary>
		/// This only stores the command. doPTZOperation carries it out, and TimerPTZ_Tick repeats
		/// it on every elapse, so a held command keeps acting.
		/// </summary>
		public void setPTZCmd(PtzCmd ptzCmd)
		{
			strPTZcmd = ptzCmd;
		}

		/// <summary>
		/// Carries out the current PTZ command: digitally on the picture, or optically through the
		/// NVR's camMove CGI.
		/// </summary>
		public void doPTZOperation()
		{
			// Digital moves pretend a click at the middle of one edge. MoveLeft passes (0,
			// Height/2), which is Width/2 from the centre, so doDigitalPTZ shifts the zoom centre
			// by half the control width in zoom space.
			if (ePTZType.DIGITAL == PTZType)
			{
				switch (strPTZcmd)
				{
					case PtzCmd.MoveLeft: doDigitalPTZ(0, Height / 2); break;
					case PtzCmd.MoveRight: doDigitalPTZ(Width, Height / 2); break;
					case PtzCmd.MoveUp: doDigitalPTZ(Width / 2, 0); break;
					case PtzCmd.MoveDown: doDigitalPTZ(Width / 2, Height); break;
					case PtzCmd.ZoomIn: showThumbnail(true); increaseDZoom(5); break;
					case PtzCmd.ZoomOut: increaseDZoom(-5); break;
					case PtzCmd.ZoomOut100: setDigitalZoomValue(0); break;
				}
			}
			else if (ePTZType.OPTICAL == PTZType && mObjCgiCtrl != null)
			{
				// The optical branch has no ZoomOut100 case, so that command does nothing on an
				// optical camera.
				switch (strPTZcmd)
				{
					// The second argument carries zoom commands and the third carries direction
					// commands. The unused one is an empty string.
					case PtzCmd.MoveLeft: mObjCgiCtrl.moveCamera((short)CamIndex, "", MOVELEFT); break;
					case PtzCmd.MoveRight: mObjCgiCtrl.moveCamera((short)CamIndex, "", MOVERIGHT); break;
					case PtzCmd.MoveUp: mObjCgiCtrl.moveCamera((short)CamIndex, "", MOVEUP); break;
					case PtzCmd.MoveDown: mObjCgiCtrl.moveCamera((short)CamIndex, "", MOVEDOWN); break;
					case PtzCmd.ZoomIn: mObjCgiCtrl.moveCamera((short)CamIndex, ZOOMIN, ""); break;
					case PtzCmd.ZoomOut: mObjCgiCtrl.moveCamera((short)CamIndex, ZOOMOUT, ""); break;
				}
			}
		}

		/// <summary>
		/// A System.Timers timer raises Elapsed on a thread-pool thread, so doPTZOperation runs off
		/// the UI thread here.
		/// </summary>
		private void TimerPTZ_Tick(object sender, System.Timers.ElapsedEventArgs e)
		{
			doPTZOperation();
		}

		/// <summary>
		/// Splits a frame's Pragma value "time;sequence;copies" into [time, sequence, copies].
		/// </summary>
		internal string[] splitPragmaString(string pstrInputPragma)
		{
			// Missing fields keep the defaults "", "0" and "1", and extra fields are ignored.
			// "t;7" gives ["t", "7", "1"], and an empty string gives ["", "0", "1"].
			string[] istrSplitArray = splitString(pstrInputPragma.Trim(), ";");
			string[] ostrSplitArray = { "", "0", "1" };
			for (int icnt = 0; icnt < istrSplitArray.Length && icnt < ostrSplitArray.Length; icnt++)
			{
				ostrSplitArray[icnt] = istrSplitArray[icnt].Trim();
			}
			return ostrSplitArray;
		}

		/// <summary>
		/// Reads one part of a multipart JPEG stream: the headers up to the blank line, then
		/// Content-Length bytes and the line break after them. Returns null at the end marker or
		/// the end of the stream.
		/// </summary>
		internal static byte[] readMultipartImage(Stream responseStream, out string headers)
		{
			// Each byte is cast straight to a char. The header buffer restarts after every blank
			// line that does not belong to an image part.
			StringBuilder sb = new StringBuilder();
			headers = "";
			while (true)
			{
				int b = responseStream.ReadByte();
				if (b < 0)
					return null;
				sb.Append((char)b);
				if (sb.Length >= 4 && sb.ToString(sb.Length - 4, 4) == "\r\n\r\n")
				{
					headers = sb.ToString();
					int iPos = headers.IndexOf(CONTENT_LENGTH_HEADER_PREFIX);
					if (iPos < 0)
					{
						if (headers.IndexOf("--theboundary\r\n\r\n") > -1)
							return null;
						sb.Length = 0;
						continue;
					}
					// The headers always end in "\r\n\r\n", so IndexOfAny always finds a line
					// break after the value. A value that is not a number makes Int32.Parse throw.
					string imageSizeString = headers.Substring(iPos + CONTENT_LENGTH_HEADER_PREFIX.Length);
					int iLength = Int32.Parse(imageSizeString.Substring(0, imageSizeString.IndexOfAny(new char[] { '\r', '\n' })));
					byte[] image = new byte[iLength];
					int iRead = 0;
					// Read may return fewer bytes than asked for, so it is repeated. If the stream
					// closes mid-image, the method returns null and the partial image is dropped.
					while (iRead < iLength)
					{
						int n = responseStream.Read(image, iRead, iLength - iRead);
						if (n <= 0)
							return null;
						iRead += n;
					}
					// Bytes after the image, such as its line break and the next boundary, are
					// read into the next call's header buffer.
					return image;
				}
			}
		}

		/// <summary>
		/// Gets the PRAGMA_TIME/SEQ/COPIES fields of a part's headers, or null when it has none.
		/// </summary>
		internal string[] getPragma(string headers)
		{
			int iPos = headers.IndexOf(PRAGMA_HEADER_PREFIX);
			if (iPos < 0)
				return null;
			string strInfo = headers.Substring(iPos + PRAGMA_HEADER_PREFIX.Length);
			// The value runs from just after the prefix to the first line break.
			return splitPragmaString(strInfo.Substring(0, strInfo.IndexOfAny(new char[] { '\r', '\n' })));
		}

		private void showStatus(string sStatus)
		{
			showStatus(sStatus, true);
		}

		private void showStatus(string pstrMessage, bool bShow)
		{
			try
			{
				// Invoke blocks the caller until the UI thread has run the update. A
				// ThreadAbortException while waiting is swallowed without logging.
				if (mLblStatus.InvokeRequired)
				{
					SetLabelVisibleCallback d = new SetLabelVisibleCallback(showStatus);
					Invoke(d, new object[] { pstrMessage, bShow });
				}
				else
				{
					mLblStatus.Text = pstrMessage;
					mLblStatus.Visible = bShow;
				}
			}
			catch (ThreadAbortException)
			{
			}
			catch (Exception e)
			{
				logError("showStatus: " + e.ToString());
			}
		}

		private void showThumbnail(bool bShow)
		{
			try
			{
				if (mPicThumbNail.InvokeRequired)
				{
					ShowThumbNailCallback d = new ShowThumbNailCallback(showThumbnail);
					Invoke(d, new object[] { bShow });
				}
				else
				{
					mPicThumbNail.Visible = bShow;
				}
			}
			catch (ThreadAbortException)
			{
			}
			catch (Exception e)
			{
				logError("showThumbnail: " + e.ToString());
			}
		}

		/// <summary>
		/// For example, with the name "Front Entrance Camera", the label reads "Front Entranc" plus
		/// " - " and the status, because the name is cut to 15 characters.
		/// </summary>
		private void setStatusBarText(string pstrStatus)
		{
			try
			{
				if (lblTime.InvokeRequired)
				{
					SetStatusTextCallback d = new SetStatusTextCallback(setStatusBarText);
					Invoke(d, new object[] { pstrStatus });
				}
				else if (null != CameraName && "" != CameraName && "" != pstrStatus)
				{
					// Only the first 15 characters of the camera name go before the status.
					lblTime.Text = CameraName.Substring(0, Math.Min(15, CameraName.Length)) + " - " + pstrStatus;
				}
				else
				{
					lblTime.Text = pstrStatus;
				}
			}
			catch (ThreadAbortException)
			{
			}
			catch (Exception e)
			{
				logError("setStatusBarText: " + e.ToString());
			}
		}

		private void setDebugText(string pstrDebugInfo)
		{
			try
			{
				if (lblStatus.InvokeRequired)
				{
					// Not waited for: the display threads call this holding mOImageSync, which the UI
					// thread takes in stopPlayback and showVideo.
					SetDebugTextCallback d = new SetDebugTextCallback(setDebugText);
					BeginInvoke(d, new object[] { pstrDebugInfo });
				}
				else
				{
					lblStatus.Text = pstrDebugInfo;
				}
			}
			catch (ThreadAbortException)
			{
			}
			catch (Exception e)
			{
				logError("setDebugText: " + e.ToString());
			}
		}

		#region Live video in the thumbnail

		private void killLiveMJPG()
		{
			try
			{
				// The call is made only while msLiveUrl is set, and clearing it afterwards makes a
				// second call do nothing. closeStreams calls this before it aborts the request.
				if (mObjCgiCtrl != null && msLiveUrl != null)
				{
					mObjCgiCtrl.killLiveMjpg(mulUID.ToString());
					msLiveUrl = null;
				}
			}
			catch (Exception e)
			{
				logError("killLiveMJPG: " + e.ToString());
			}
		}

		/// <summary>
		/// Reads the camera's live MJPEG stream (livemjpg under a UID that touchLiveUID keeps
		/// alive) and hands each frame to displayLiveVideoThread.
		/// </summary>
		private void fetchLiveVideoThread()
		{
			HttpWebRequest webRequest = null;
			HttpWebResponse webResponse = null;
			Stream responseStream = null;
			string headers;
			while (true)
			{
				try
				{
					if (mObjCgiCtrl == null)
					{
						mObjCgiCtrl = new VZCGIControl(ZerverIP);
						mObjCgiCtrl.USERNAME = UserName;
						mObjCgiCtrl.PASSWORD = Password;
					}
					// Random.Next is never negative, so the cast to ulong keeps the value. Each
					// connection uses a new UID, which touchLiveUID sends back to the NVR every 60
					// s.
					mulUID = (ulong)mRRandom.Next();
					msLiveUrl = mObjCgiCtrl.getLiveMjpgUrl((short)CamIndex, (short)ViewFR, mulUID.ToString());
					webRequest = (HttpWebRequest)WebRequest.Create(msLiveUrl);
					webRequest.PreAuthenticate = true;
					webRequest.Credentials = new NetworkCredential(UserName, Password);
					webRequest.Timeout = SERVERTIMEOUT;
					// Credentials are sent both through PreAuthenticate and through an explicit
					// Basic header built from "user:password" in Base64.
					webRequest.Headers.Add("Authorization", "basic " + Convert.ToBase64String(Encoding.ASCII.GetBytes(UserName + ":" + Password)));
					webRequest.Pipelined = false;
					webRequest.KeepAlive = false;
					webResponse = (HttpWebResponse)webRequest.GetResponse();
					responseStream = webResponse.GetResponseStream();
					byte[] image;
					while ((image = readMultipartImage(responseStream, out headers)) != null)
					{
						lock (mOLiveImgSync)
						{
							// Only the newest frame is kept. If the display thread falls behind,
							// frames stored before it wakes are overwritten and never drawn.
							mbyteCurrLiveImgBytes = image;
							mbLiveImgAvailable = true;
							Monitor.PulseAll(mOLiveImgSync);
						}
					}
				}
				catch (ThreadAbortException)
				{
					closeStreams(webRequest, webResponse, responseStream);
					return;
				}
				catch (Exception e)
				{
					logError("fetchLiveVideoThread: " + e.ToString());
				}
				// This point is also reached when the stream ends normally. Every disconnect,
				// whatever the cause, waits TIMEOUT5SEC and then reconnects with a new UID.
				closeStreams(webRequest, webResponse, responseStream);
				Thread.Sleep(TIMEOUT5SEC);
			}
		}

		/// <summary>
		/// Draws each live frame into the thumbnail.
		/// </summary>
		private void displayLiveVideoThread()
		{
			showThumbnail(true);
			while (true)
			{
				try
				{
					byte[] image;
					lock (mOLiveImgSync)
					{
						while (!mbLiveImgAvailable)
						{
							Monitor.Wait(mOLiveImgSync);
						}
						mbLiveImgAvailable = false;
						image = mbyteCurrLiveImgBytes;
					}
					// The MemoryStream stays open because an Image made with FromStream needs its
					// stream for as long as the Image is used.
					Image bmp = Image.FromStream(new MemoryStream(image));
					// The old bitmap is disposed under the same lock that resizeComponents holds
					// while it replaces mGThumbnailGraphics, so drawing never uses a disposed
					// Graphics.
					lock (this)
					{
						if (mBMLiveImageBuffer != null)
							mBMLiveImageBuffer.Dispose();
						mBMLiveImageBuffer = bmp;
						mGThumbnailGraphics.DrawImage(mBMLiveImageBuffer, 0, 0, mPicThumbNail.Width, mPicThumbNail.Height);
					}
				}
				catch (ThreadAbortException)
				{
					return;
				}
				catch (Exception e)
				{
					// A frame that fails to decode or draw is logged and skipped, and the loop
					// waits for the next one.
					logError("displayLiveVideoThread: " + e.ToString());
				}
			}
		}
		#endregion

		#region Toolbar handlers

		private void raiseButtonMouseDown(object sender, BtnType enumBtnType, MouseEventArgs e)
		{
			// Nothing happens when no host has subscribed.
			if (Button_MouseDown != null)
				Button_MouseDown(sender, enumBtnType, e);
		}

		private void btnLiveVideo_MouseDown(object sender, MouseEventArgs e)
		{
			raiseButtonMouseDown(sender, BtnType.Live, e);
		}

		private void btnSync_MouseDown(object sender, MouseEventArgs e)
		{
			raiseButtonMouseDown(sender, BtnType.Synchronize, e);
		}

		private void btnViewSnapShots_MouseDown(object sender, MouseEventArgs e)
		{
			raiseButtonMouseDown(sender, BtnType.Snapshot, e);
		}

		private void btnPrint_MouseDown(object sender, MouseEventArgs e)
		{
			raiseButtonMouseDown(sender, BtnType.Print, e);
		}

		private void btnSearch_Click(object sender, EventArgs e)
		{
			DateTime dt = dtTimePickStartDate.Value;
			// The combo indices are passed as hour and minute, so index 13 means 13 h. With
			// nothing selected, -1 is passed on as is. Seconds are always 0.
			showVideo(dt.Year, dt.Month, dt.Day, cmbHour.SelectedIndex, cmbMin.SelectedIndex, 0);
		}

		private void btnPlay_Click(object sender, EventArgs e)
		{
			// Before the first start, Play acts like Search.
			if (mbWasPreviouslyStarted)
				PAUSE = false;
			else
				btnSearch_Click(sender, e);
		}

		private void btnPause_Click(object sender, EventArgs e)
		{
			PAUSE = true;
		}

		private void btnStop_Click(object sender, EventArgs e)
		{
			stopPlayback();
		}

		private void btnForward_Click(object sender, EventArgs e)
		{
			// FORWARD is read for each frame step and for each next second, so the new direction
			// takes effect within the current second.
			FORWARD = true;
			PAUSE = false;
		}

		private void btnReverse_Click(object sender, EventArgs e)
		{
			FORWARD = false;
			PAUSE = false;
		}

		private void cmbSpeed_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The list starts at Slow (-1), so the speed code is the index less one.
			CURRSPEED = cmbSpeed.SelectedIndex - 1;
		}

		/// <summary>
		/// Each click flips the search panel, and the play controls always take the opposite state.
		/// </summary>
		private void btnToggle_Click(object sender, EventArgs e)
		{
			panelSearch.Visible = !panelSearch.Visible;
			panelPlayControls.Visible = !panelSearch.Visible;
		}

		private void btnISO_Click(object sender, EventArgs e)
		{
			panelISOControl.Visible = !panelISOControl.Visible;
			panelISOControl.BringToFront();
		}

		private void btnHide_Click(object sender, EventArgs e)
		{
			panelISOControl.Visible = false;
		}

		/// <summary>
		/// Asks the NVR for an ISO of the chosen minutes; the NVR's page opens in the browser.
		/// </summary>
		private void btnGo_Click(object sender, EventArgs e)
		{
			DateTime dt = dtTimePickStartDate.Value;
			// numMins comes from objIsoMin at the chosen index, while the start hour and minute
			// are the combo texts rather than their indices.
			string url = ProtocolPrefix + ZerverIP + "/vz-cgi/createVZIso?camIndex=" + CamIndex + "&year=" + dt.Year + "&day=" + dt.Day
				+ "&month=" + dt.Month + "&numMins=" + objIsoMin[cmMinIso.SelectedIndex].ValueMem
				+ "&sh=" + cmbHourIso.Text + "&sm=" + cmbMinIso.Text;
			try
			{
				// Process.Start hands the URL to the shell, which opens it in the default browser.
				Process.Start(url);
			}
			catch (Exception excep)
			{
				logError("btnGo_Click: " + excep.ToString());
			}
			// The panel closes whether or not the browser could be started.
			panelISOControl.Visible = false;
		}

		private void dtTimePickStartDate_ValueChanged(object sender, EventArgs e)
		{
			// DateTime.ToString uses the current culture's date and time format.
			lblStartAt.Text = "From: " + dtTimePickStartDate.Value.ToString();
		}

		// The control's own mouse events are handed on to the host under the names it listens to.
		private void PelreTec_onCustomMouseEnter(object sender, EventArgs e)
		{
			if (StreamingPbControl_MouseEnter != null)
				StreamingPbControl_MouseEnter(this, e);
		}

		private void PelreTec_onCustomMouseLeave(object sender, EventArgs e)
		{
			if (StreamingPbControl_MouseLeave != null)
				StreamingPbControl_MouseLeave(this, e);
		}

		private void PelreTec_PlaybackMouseDown(object sender, MouseEventArgs e)
		{
			if (StreamingPbControl_MouseDown != null)
				StreamingPbControl_MouseDown(this, e);
		}

		/// <summary>
		/// Handlers of PbThread_End run on whatever thread raises this, and the display loop raises
		/// its end-time event from its own thread.
		/// </summary>
		private void PelreTec_onEndTimeCustomReached()
		{
			if (PbThread_End != null)
				PbThread_End();
		}
		#endregion
	}
}
