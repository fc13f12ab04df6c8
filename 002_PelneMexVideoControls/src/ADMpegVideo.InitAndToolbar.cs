/*
 * Sets up, drives and tears down a video control that shows either a live camera stream or a
 * playback list from a networked recorder. The init overloads set the connection details and
 * player mode, stop any earlier stream or playlist, start the decoder once and create a fresh
 * playlist for non-live modes. fetchLiveVideoThread runs as a worker loop: it reads
 * length-prefixed frames from an HTTP multipart response and hands each finished frame to readers
 * waiting on mOLiveImgSync. Toolbar handlers change shared flags such as PAUSE, FORWARD and
 * CURRSPEED, or open recorder CGI pages. Label helpers move worker-thread updates onto the UI
 * thread.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using System.Threading;
using System.Net;
using System.IO;
using System.Text;

namespace PelneMex.VideoControls
{
	public partial class ADMpegVideo : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Runs only when called with disposing true, as the runtime calls it during disposal.
		/// mIsDisposing is raised first, so it is already set while stopVideo and anything it
		/// triggers runs. After that, the GDI objects are released and the frame byte arrays are
		/// dropped. base.Dispose always runs last, on both paths.
		/// </summary>
		protected override void Dispose( bool disposing)
		{	
			if(disposing)
			{
				mIsDisposing = true;
				//stopping of threads and connections are made subsequently.
				stopVideo();				

				if(mGVideoGraphics != null)
					mGVideoGraphics.Dispose();

				if(mGThumbnailGraphics != null)
					mGThumbnailGraphics.Dispose();

				if (mPDragRectPen != null)
					mPDragRectPen.Dispose();

				if(mPThumbnailMarkRectPen != null)
					mPThumbnailMarkRectPen.Dispose();

				if(mbyteCurrentImageBytes != null)
					mbyteCurrentImageBytes = null;
				
				if(mDestBMPBytesSerial != null)
					mDestBMPBytesSerial = null;

				if(mDoDispVideoDestBMPBytes != null)
					mDoDispVideoDestBMPBytes = null;
				
				if(mAlertBrush != null)
					mAlertBrush.Dispose();

				if(mAlertFont != null)
					mAlertFont.Dispose();
				if(components != null) 
					components.Dispose();
			}
			base.Dispose( disposing );
		}
		/// <summary>
		/// Overriding with an empty body skips the base class's background fill. The paint handlers
		/// below draw the whole frame over the control instead.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs pevent)
		{
		}
		/// <summary>
		/// Can be called again on a control that is already running, for example to switch recorder
		/// or mode. The status label keeps its reconnection text while mReconnectionInProgress is
		/// set. A new CGI control is built on every call, so later CGI commands use the latest
		/// address and credentials.
		/// </summary>
		public void init(string pstrNvrIP, int piCamIndex, string pstrCameraName, string pstrCameraBrand, string pstrUserName, string pstrPassword, bool pbSyncPlayback, bool pbMegaPixelCamera, CommonLib.PlayerMode Mode, CommonLib.EPtzType pePtzType )
		{			this.NvrIP				= pstrNvrIP;
			this.CamIndex			= piCamIndex;
			this.CameraName			= pstrCameraName;
			this.CameraBrand		= pstrCameraBrand;
			if (!mReconnectionInProgress)
				mLblStatus.Text			= pstrCameraName;
			this.UserName			= pstrUserName;
			this.Password			= pstrPassword;
			this.SyncPlayback		= pbSyncPlayback;
			
			this.MegaPixelCamera	= pbMegaPixelCamera;
			this.PTZType			= pePtzType;	
			
			// A live stream is stopped before the mode leaves Live: stopVideo picks its branch from the mode.
			if( CommonLib.PlayerMode.Live.Equals(mbPlayerMode) && ! CommonLib.PlayerMode.Live.Equals(Mode) )
				stopVideo();
			mbPlayerMode            = Mode;
			
			initAlertParams();
			
			mbEndTimeSet            = false;

			// Live mode hides both the playback controls and the status bar. Every other mode
			// shows the status bar.
			if( CommonLib.PlayerMode.Live.Equals(mbPlayerMode) )
			{
				SHOWPBCTRLS = false;
				panelStatusBar.Visible = false;
			}
			else
			{
				panelStatusBar.Visible = true;
			}
			//WasPreviouslyStarted means	: there is a PlayList of another NVR, subsequently we want to dispose it
			//							  and create the PlayList for this NVR						
			if(mbWasPreviouslyStarted)			
			{
				stopPlayback();
			}
			
			// The decoder is initialised only once. Later calls reuse it.
			if( veMpeg4DecoderCtrl1.Initialized.Equals( false ) )
			{
				veMpeg4DecoderCtrl1.init(false, AppRegPath);
			}
					
			if ( ! CommonLib.PlayerMode.Live.Equals(mbPlayerMode) )
				mPlayList = new Mivibex.VxPlayListLib.VxPlayList();
			
			mObjCgiCtrl = new JaldeVan.VZCGIControl( NvrIP );
			mObjCgiCtrl.USERNAME = UserName;
			mObjCgiCtrl.PASSWORD = Password;
		}//End of init()
		/// <summary>
		/// A lighter overload that does not change the stored mode or the connection details. It
		/// only makes sure the decoder is ready and, for non-live modes, replaces the playlist
		/// after stopping a previous playback.
		/// </summary>
		public void init( CommonLib.PlayerMode Mode )
		{
			//donot create new PlayList if playermode is live
			
			if (veMpeg4DecoderCtrl1.Initialized.Equals(false))
			{
				veMpeg4DecoderCtrl1.init(false, AppRegPath);
			}
			//if WasPreviouslyStarted means: there is a playlist of another NVR, subsequently we want to dispose it
			//							     and create the playlist for this NVR						
			if ( ! CommonLib.PlayerMode.Live.Equals(Mode))
			{
				if (mbWasPreviouslyStarted)			
				{
					stopPlayback();
				}
				mPlayList = new Mivibex.VxPlayListLib.VxPlayList();
			}

		}
		/// <summary>
		/// The play-control panel and the search panel are shown as opposites. The toggle button
		/// that switches between them is visible only when search controls are requested.
		/// </summary>
		public void showButtons( bool pbShowHoverToolbar, bool pbSearchControls, bool pbLiveVideo, bool pbSync, bool pbISO, bool pbSnapshot, bool pbPrint)
		{
			btnLiveVideo.Visible		 = pbLiveVideo;
			btnSync.Visible				 = pbSync;
			btnISO.Visible				 = pbISO;
			btnViewSnapShots.Visible	 = pbSnapshot;
			panelPlayControls.Visible	= !pbSearchControls;
			panelSearch.Visible			 = pbSearchControls;
			btnToggle.Visible			 = pbSearchControls;
			mbShowHoverToolbar			 = pbShowHoverToolbar;
			btnPrint.Visible			 = pbPrint;
		}
		/// <summary>
		/// Releasing a PTZ button stops TimerPTZ. handleKeyUp does the same for key release.
		/// </summary>
		private void PTZButton_MouseUp(object sender, MouseEventArgs e)
		{
			TimerPTZ.Stop();
		}

		public void setVZTimeOffset( long plOffsetInTicks )
		{
			mlVZTimeOffset = plOffsetInTicks;
		}

		private string[] splitPragmaString(string pstrInputPragma)
		{
			// When there is no "=", IndexOf returns -1, so nothing is removed from the front.
			pstrInputPragma = pstrInputPragma.Remove( 0, pstrInputPragma.IndexOf("=") + 1);
			string[] istrSplitArray = splitString(pstrInputPragma, ";");
			string[] ostrSplitArray = { "", "", "" };
			int	iYear = 0, iMonth = 0, iDay = 0, iHour = 0, iMin = 0, iSec = 0, itimeOffset = 0, iNumMinBroadcasted = 0;
			for( int icnt = 0; icnt < istrSplitArray.Length; icnt ++ )
			{
				// A field without a colon is parsed whole, because IndexOf gives -1 and
				// Substring(0) keeps the full text. Each value is parsed as a short, so numbers
				// above 32767 throw.
				string istrTmp = istrSplitArray[icnt].Substring(istrSplitArray[icnt].IndexOf(":")+1);
				switch( icnt )
				{
					case 0: iYear = short.Parse(istrTmp); break;
					case 1: iMonth = short.Parse(istrTmp); break;
					case 2: iDay = short.Parse(istrTmp); break;
					case 3: iHour = short.Parse(istrTmp); break;
					case 4: iMin = short.Parse(istrTmp); break;
					case 5: iSec = short.Parse(istrTmp); break;
					case 6: itimeOffset = short.Parse(istrTmp); break;
					case 7:
						istrTmp = istrTmp.Remove( 0, istrTmp.IndexOf("=")+1);
						iNumMinBroadcasted = short.Parse(istrTmp); break;

					default: break;
				}
			}
			ostrSplitArray[0] = (new DateTime(iYear, iMonth, iDay, iHour, iMin, iSec)).ToString();
			ostrSplitArray[1] = itimeOffset.ToString();
			ostrSplitArray[2] = iNumMinBroadcasted.ToString();
			return ostrSplitArray;
		}
		/// <summary>
		/// Uses BeginInvoke, so a worker thread does not wait for the label to change.
		/// </summary>
		private void showStatus( string sStatus)
		{
			try
			{
				// Label updates can come from worker threads, so the call is passed to the UI
				// thread. It is not waited for, here and in the helpers below that stopPlayback
				// calls: at the end of a list the display thread runs stopPlayback, which holds the
				// control's lock that a stop on the UI thread waits for.
				if( mLblStatus.InvokeRequired )
				{
					SetLabelCallback d = new SetLabelCallback(showStatus);
					this.BeginInvoke(d, new object[]  { sStatus } );
				}
				else
				{
					mLblStatus.Visible = true;
					mLblStatus.Text = sStatus;
				}
			}
			catch ( System.Threading.ThreadAbortException)
			{
				// Rethrown: Mono does not raise the abort again at the end of this block once
				// the thread has caught another exception, and the display thread would play on.
				throw;
			}
			catch ( Exception e )
			{
				CommonLib.logError( MODULE_NAME, "showStatus", e );
			}
		}
		private void showThumbnail( bool bShow )
		{
			try
			{
				if( mPicThumbNail.InvokeRequired )
				{
					ShowThumbNailCallback d = new ShowThumbNailCallback(showThumbnail);
					this.BeginInvoke(d, new object[]  { bShow } );
				}
				else
				{
					mPicThumbNail.Visible = bShow;
				}
			}
			catch (Exception e)
			{
				CommonLib.logError(MODULE_NAME,"showThumbnail: ", e);
			}
		}
		/// <summary>
		/// Unlike the string-only overload, this one uses Invoke. The calling worker blocks until
		/// the UI thread has applied the visibility change.
		/// </summary>
		public void showStatus( bool bShow )
		{
			if( mLblStatus.InvokeRequired )
			{
				SetStatusCallback d = new SetStatusCallback(showStatus);
				this.Invoke(d, new object[]  { bShow });
			}
			else
			{
				mLblStatus.Visible = bShow;
			}
		}
		/// <summary>
		/// Also uses a blocking Invoke. Text is set before visibility, so the label never shows
		/// with stale text.
		/// </summary>
		public void showStatus( string pstrMessage, bool bShow)
		{
			try
			{
				if( mLblStatus.InvokeRequired )
				{
					SetLabelVisibleCallback d = new SetLabelVisibleCallback(showStatus);
					this.Invoke(d, new object[]  { pstrMessage, bShow } );
				}
				else
				{
					mLblStatus.Text = pstrMessage;
					mLblStatus.Visible	= bShow;
				}
			}
			catch ( System.Threading.ThreadAbortException)
			{
				throw;
			}
			catch ( Exception e )
			{
				CommonLib.logError( MODULE_NAME, "showStatus(string,bool): ", e );
			}		
		}
		/// <summary>
		/// Writes to lblTime, which is a different label from the mLblStatus used by showStatus. A
		/// camera name is cut to 15 characters before the status is added. For example, a
		/// 20-character name "FrontEntranceCameraA" with status "Paused" becomes "FrontEntranceCa -
		/// Paused". When a camera name is set, an empty status clears the label. Without a name,
		/// the status is shown as it is.
		/// </summary>
		private void setStatusBarText( string pstrStatus )
		{
			try
			{
				if( lblTime.InvokeRequired )
				{
					SetStatusTextCallback d = new SetStatusTextCallback(setStatusBarText);
					this.BeginInvoke(d, new object[]  { pstrStatus } );
				}
				else
				{
					if( null != CameraName && "" != CameraName )
					{
						if( "" != pstrStatus )
						{
							int icnt = CameraName.Length;
							if( CameraName.Length > 15 )
							{
								icnt = 15;
							}
							lblTime.Text = CameraName.Substring( 0, icnt ) + " - " + pstrStatus;
						}
						else
						{
							lblTime.Text = "";
						}
					}
					else
					{
						lblTime.Text = pstrStatus;
					}
				}
			}
			catch ( System.Threading.ThreadAbortException)
			{
				throw;
			}
			catch ( Exception e )
			{
				CommonLib.logError( MODULE_NAME, "setStatusBarText: ", e );
			}
		}
		/// <summary>
		/// Writes to lblStatus, whose full text lblStatus_MouseHover also shows as a tooltip.
		/// </summary>
		private void setDebugText( string pstrDebugInfo )
		{
			try
			{
				if( lblStatus.InvokeRequired )
				{
					SetDebugTextCallback d = new SetDebugTextCallback(setDebugText);
					this.BeginInvoke(d, new object[]  { pstrDebugInfo } );
				}
				else
				{
					lblStatus.Text = pstrDebugInfo;
				}
			}
			catch ( System.Threading.ThreadAbortException)
			{
				throw;
			}
			catch ( Exception e )
			{
				CommonLib.logError( MODULE_NAME, "setDebugText: ", e );
			}		
		}
		private void lblStatus_MouseHover(object sender, System.EventArgs e)
		{
			toolTipStrPb.SetToolTip(lblStatus,lblStatus.Text);
		}
		private void btnStop_Click(object sender, System.EventArgs e)
		{	
			stopPlayback();
		}
		/// <summary>
		/// Backward playback.
		/// </summary>
		private void btnReverse_Click(object sender, System.EventArgs e)
		{
			//Frames are to be extracted in reverse order
			FORWARD			= false;
			btnReverse.Enabled = false;
			btnForward.Enabled = true;
		}
		/// <summary>
		/// Forward Playback
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnForward_Click(object sender, System.EventArgs e)
		{
			//Frames are to be extracted in forward order
			FORWARD			=	true;
			btnForward.Enabled = false;
			btnReverse.Enabled = true;
		}
		private void btnPause_Click(object sender, System.EventArgs e)
		{
			//Pause the playback
			PAUSE			=	true;
			btnPause.Enabled=	false;
			btnPlay.Enabled = true;
		}
		/// <summary>
		/// Display the label when that date portion has been changed.
		/// </summary>
		private void dtTimePickStartDate_ValueChanged(object sender, System.EventArgs e)
		{
			lblStartAt.Text = "From: "+dtTimePickStartDate.Value.Date.ToShortDateString();			
		}
		/// <summary>
		/// /vz-cgi/createVZIso url
		/// </summary>
		private void btnGo_Click(object sender, System.EventArgs e)
		{
			try
			{
				if(NvrIP!=null  &&  NvrIP != "")
				{					
					// The minute count comes from objIsoMin at the combo's selected index, so the
					// combo's item order must match createIsoMinArray. With no selection the index
					// is -1, and the lookup throws into the catch below. The hour and minute texts
					// are URL-escaped. The date parts are numbers and go in unescaped.
					string txvzcgiCmd  = PelneMex.CommonLib.ProtocolPrefix + NvrIP + "/vz-cgi/createVZIso?camIndex="+CamIndex+"&year="+dtTimePickStartDate.Value.Year + "&day=" + dtTimePickStartDate.Value.Day + "&month="+ dtTimePickStartDate.Value.Month +"&numMins="+objIsoMin[cmMinIso.SelectedIndex].ValueMem+"&sh="+Uri.EscapeDataString(cmbHourIso.Text)+"&sm="+Uri.EscapeDataString(cmbMinIso.Text);
						
					// Process.Start hands the URL to the shell, which opens it with the system's
					// default handler.
					Process.Start(txvzcgiCmd);
				}
			}
			catch( Exception e1 )
			{
				CommonLib.logError( MODULE_NAME, "btnGo_Click", e1 );
			}
		}
		/// <summary>
		/// Set Current Speed accordingly to table
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void cmbSpeed_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			switch(cmbSpeed.SelectedIndex)
			{
				case 0:
					CURRSPEED	= -1;
					break;
				case 1:
					CURRSPEED	= 0;
					break;
				case 2:
					CURRSPEED	= 1;
					break;
				case 3:
					CURRSPEED	= 2;
					break;
				case 4:
					CURRSPEED	= 3;
					break;
				case 5:
					CURRSPEED	= 4;
					break;
				default:
					break;
			}
		}
		
		private void btnPlay_Click(object sender, System.EventArgs e)
		{
			PAUSE		= false;
			btnPause.Enabled= true;
			btnPlay.Enabled = false;
		}

		/// <summary>
		/// Shows the available snapshots when clicked
		/// </summary>
		private void btnViewSnapShots_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Requests the snapshot table for the frame time currently shown, broken into
				// separate date and time fields.
				DateTime reqTime = CURR_DISP_TIME;
				string stXVZCmd =	PelneMex.CommonLib.ProtocolPrefix + NvrIP + "/vz-cgi/snapshotTable?"+ 
									"camIndex="+CamIndex+ 
									"&year="+reqTime.Year+
									"&month="+reqTime.Month+
									"&day="+reqTime.Day+
									"&hour="+reqTime.Hour+
									"&minute="+reqTime.Minute+
									"&second="+reqTime.Second;
				Process.Start(stXVZCmd);
			}
			catch( Exception e1 )
			{
				CommonLib.logError( MODULE_NAME, "btnViewSnapShots_Click: ", e1 );
			}
		}

		/// <summary>
		/// Shows or hides the ISO creation toolbar
		/// </summary>
		private void btnISO_Click(object sender, System.EventArgs e)
		{
			// Switches between the collapsed height of 20 and the expanded height of 65 that shows
			// the ISO controls. Any other current height collapses to 20.
			if(panelToolBar.Height == 20)
				panelToolBar.Height = 65;
			else
				panelToolBar.Height = 20;
		}

		private void btnHide_Click(object sender, System.EventArgs e)
		{
			panelToolBar.Height = panelTop.Height;
		}

		private void btnToggle_Click(object sender, System.EventArgs e)
		{
			if(panelSearch.Visible == true)
			{
				panelSearch.Visible			= false;
				panelPlayControls.Visible	= true;
			}
			else
			{
				panelPlayControls.Visible	= false;
				panelSearch.Visible			= true;
			}							
		}

		/// <summary>
		/// The live, sync and print buttons handle nothing themselves. Each raises Button_MouseDown
		/// with its own BtnType, and only when a handler is attached.
		/// </summary>
		private void btnLiveVideo_MouseDown(object sender, MouseEventArgs e)
		{	
			if(Button_MouseDown != null)
			{
				Button_MouseDown(sender,CommonLib.BtnType.Live, e);
			}
		}

		private void btnSync_MouseDown(object sender, MouseEventArgs e)
		{
			if(Button_MouseDown != null)
			{
				Button_MouseDown(sender,CommonLib.BtnType.Synchronize, e);
			}
		}
		private void btnPrint_MouseDown(object sender, MouseEventArgs e)
		{
			if(Button_MouseDown != null)
			{
				Button_MouseDown(sender,CommonLib.BtnType.Print, e);
			}
		}
		/// <summary>
		/// Worker loop that never returns except on ThreadAbortException. Each pass opens a fresh
		/// HTTP request and reads frames until an error, then sleeps 5 seconds and reconnects.
		/// blLiveBitmapBytes is a 2048-byte read chunk. blLiveBitmapBytesSerial is a 4096-byte
		/// window in which each part header is gathered.
		/// </summary>
		private void fetchLiveVideoThread()
		{
			
			byte[] blLiveBitmapBytes	= new byte[2048];
			byte[] blLiveBitmapBytesSerial = new byte[2 * blLiveBitmapBytes.Length];
			
			string strImageSize			= null;
			
			HttpWebRequest  webRequest	= null;
			HttpWebResponse webResponse = null;
			Stream			responseStream = null;

			string	tmpStr				= null;
			string	headerStr			= "";
			bool	bError				= false;
			char[] Lf_Cr				= { '\n','\r' };

			while( true )
			{				
				// Closing at the top of every pass releases the previous connection, whichever
				// exit path left it open.
				closeStreams(webRequest, webResponse, responseStream);

				//Keep the variables intact in case of error
				strImageSize			= null;
				webRequest				= null;
				webResponse				= null;
				responseStream			= null;
				tmpStr					= null;
				headerStr				= "";
				bError					= false;

				int validData			= 0;
				int numOfBytesRead, startPos, buffSize, imSize;
				
				try
				{
					webRequest = (HttpWebRequest)HttpWebRequest.Create( msLiveUrl );
					webRequest.PreAuthenticate	= true;
					NetworkCredential nc		= new NetworkCredential(UserName, Password);
					webRequest.Credentials		= nc;
					webRequest.Timeout			= SERVERTIMEOUT;					
					// Credentials are sent in two ways: through NetworkCredential, and through a
					// hand-built Basic Authorization header with the Base64 of "user:password".
					string istrUserPassword		= string.Format( "{0}:{1}", UserName, Password );
					byte[] btUserPassword		= System.Text.Encoding.ASCII.GetBytes( istrUserPassword );
					string strUserPassWordEncoded = System.Convert.ToBase64String(btUserPassword); 
					webRequest.Headers.Add( "Authorization", "basic " + strUserPassWordEncoded );
					//
					//
					//		Live Video Multipart decoding follows
					//
					webRequest.Pipelined		= false;
					webRequest.KeepAlive		= false;
					webResponse					= (HttpWebResponse)webRequest.GetResponse();
					responseStream				= webResponse.GetResponseStream();
					int bound					= 0;
					while(	! bError )
					{
						validData				= 0;
						bound					= 0;
						numOfBytesRead			= 0;
						startPos				= 0;
						headerStr				= "";
						tmpStr					= null;
						//
						//			Actual Decoding begins
						//
						//
						//				read mime header
						//
						buffSize				= 0;
						Array.Clear( blLiveBitmapBytesSerial, 0, blLiveBitmapBytesSerial.Length );
						// Gathers header bytes 100 at a time until a blank line ends the header
						// and a Content-Length prefix appears. Up to three empty reads are
						// skipped, because continue still increments i. A fourth ends this
						// connection.
						for(int i = 0; bound == 0; i++)
						{
							numOfBytesRead			= 0;
							startPos				= buffSize = 0;
					
							//
							//				read data from responseStream
							//
							if( ( numOfBytesRead = responseStream.Read( blLiveBitmapBytes, 0, 100 ) ) <= 0 )
							{
								if( i < 3 )
									continue;
								bError = true;
								CommonLib.logError(MODULE_NAME, "fetchLiveVideoThread", "Error occured in reading header, numberOfBytes: " + numOfBytesRead );
								break;
							}
							//
							//
							//				append the read byte data
							//		
							try
							{
								Array.Copy( blLiveBitmapBytes, 0, blLiveBitmapBytesSerial, validData, numOfBytesRead);
							}
							catch ( ArgumentException e )
							{
								CommonLib.logError( MODULE_NAME , "fetchLiveVideoThread - Point 7: Source", e.ToString()
									+"\n Imagesizestring: "	+ strImageSize
									+"\n Headers: "			+ headerStr );
							}
							validData += numOfBytesRead;
							Array.Clear( blLiveBitmapBytesSerial, validData, blLiveBitmapBytesSerial.Length - validData );
							// The whole window is converted to text, cleared bytes included. Their
							// zero characters sit after the data and do not affect the searches.
							headerStr 	= new string(System.Text.Encoding.ASCII.GetChars(blLiveBitmapBytesSerial));
						
							//
							//					Locate starting position
							//
							bound		= 0;
							int tmpHeaderEnd;
							int headerEnd			= tmpHeaderEnd = -1;
							for( int istrBound = 0; istrBound < 1 && -1 == tmpHeaderEnd; istrBound ++ )
							{
								switch( istrBound )
								{
									case 0:	tmpStr		= "\r\n\r\n";	break;
									default:tmpStr		= null;			break;
								}
								if( -1 >= ( tmpHeaderEnd = headerStr.IndexOf( tmpStr ) ) )
								{					
									tmpHeaderEnd		= -1;				
								}
							}
							
							if( -1 < tmpHeaderEnd )
							{
								// headerEnd is the index of the last character of "\r\n\r\n". The
								// body then starts at headerEnd + 1, and buffSize counts the body
								// bytes already in the window.
								headerEnd 				= tmpHeaderEnd + ( tmpStr.Length - 1 );

								if ( -1 < headerStr.IndexOf(CONTENT_LENGTH_HEADER_PREFIX) )
								{
									bound				= 1;
									startPos 			= headerEnd + 1;
									buffSize 			= Math.Max( 0, validData - startPos );
								}
							}
							else if ((validData + blLiveBitmapBytes.Length) >= blLiveBitmapBytesSerial.Length)
							{
								try
								{
									Array.Copy( blLiveBitmapBytesSerial, blLiveBitmapBytes.Length, blLiveBitmapBytesSerial, 0, (validData - blLiveBitmapBytes.Length) );
								}
									catch ( ArgumentException e )
								{
									CommonLib.logError( MODULE_NAME ,"fetchLiveVideoThread - Point 8: Source", e.ToString() + "\nImagesizestring: " + strImageSize 
										+ "\n Headers: " + headerStr );
								}
								validData -= blLiveBitmapBytes.Length;
								Array.Clear( blLiveBitmapBytesSerial, validData, blLiveBitmapBytesSerial.Length - validData );
							}
						}//End of for ( int i = 0 ; bound == 0 ; i++ )
					
						//	read data
						if( 1 == bound && false == bError )
						{//[*1]
							numOfBytesRead			= 0;
							int numOfBytesToRead	= 0;
							//
							//
							//				grep image size and read image size # of bytes
							//
							imSize			= 0;
							// The length text runs from just after the prefix to the first CR or
							// LF.
							strImageSize	= headerStr.Substring( headerStr.IndexOf(CONTENT_LENGTH_HEADER_PREFIX) + CONTENT_LENGTH_HEADER_PREFIX.Length );
							strImageSize	= strImageSize.Substring( 0, strImageSize.IndexOfAny( Lf_Cr ) );
							
							try
							{
								imSize		= int.Parse( strImageSize );
							}
							catch ( Exception e )
							{
								bError	= true; 
								CommonLib.logError( MODULE_NAME , "fetchLiveVideoThread - Point 1: Source", e.ToString()  + "\nImagesizestring: " + strImageSize 
									+ "\n Headers: " + headerStr );
								continue;
							}
							// The upper bound keeps the +2 below from overflowing int.
							if ( imSize < 0 || imSize > int.MaxValue - 2 )
							{
								bError	= true;
								CommonLib.logError( MODULE_NAME , "fetchLiveVideoThread - Point 1: Source", "Invalid image size" + "\nImagesizestring: " + strImageSize 
									+ "\n Headers: " + headerStr );
								continue;
							}
							// Two bytes beyond Content-Length are read and stored with each frame.
							// For example, Content-Length 5000 makes imSize 5002. If 30 body bytes
							// were already in the window, 30 are copied first and the remaining
							// 4972 are read in chunks of at most 2048.
							imSize		+= 2;
							//
							//
							//				collect imageContents as they arrive from the stream
							//
							byte[] destBMPBytesSerial	= null;
							using ( MemoryStream imageStream = new MemoryStream() )
							{
								int headBytes				= Math.Min( buffSize, imSize );
								try
								{
									imageStream.Write( blLiveBitmapBytesSerial, startPos, headBytes );
								}
								catch ( ArgumentException e )
								{
									CommonLib.logError( MODULE_NAME , "fetchLiveVideoThread - Point 9: Source", e.ToString() + "\nImagesizestring: " + 
										strImageSize + "\n Headers: " + headerStr );
								}
								numOfBytesRead				= headBytes;
								numOfBytesToRead			= imSize - numOfBytesRead;

								//
								//
								//					read bytes until all characters are read or read error occurs
								//
								//
								while (0 < numOfBytesToRead)
								{
									// A read of zero or less means the stream ended before the
									// frame was complete. The partial frame is then discarded and
									// the connection is dropped.
									int justNowRead	=	responseStream.Read( blLiveBitmapBytes, 0, Math.Min( blLiveBitmapBytes.Length, numOfBytesToRead ) );
									if ( justNowRead <= 0 )
									{
										bError		=	true; 
										break;
									}
									imageStream.Write( blLiveBitmapBytes, 0, justNowRead );
									numOfBytesRead	+=	justNowRead;	
									numOfBytesToRead	=	imSize - numOfBytesRead;
								}
								destBMPBytesSerial		= imageStream.ToArray();
							}
							if( false == bError )
							{
								//Assign the current image
								lock( mOLiveImgSync )								
								{									
									mbyteCurrLiveImgBytes = destBMPBytesSerial;
									mbLiveImgAvailable = true;														
									Monitor.PulseAll( mOLiveImgSync );
								}
							}									
						}//End of if( 1 == bound )
					}//End of while( ! bError )
				}//End of try block
				catch ( System.IO.IOException  e )
				{
					closeStreams(webRequest, webResponse, responseStream);
					CommonLib.logError( MODULE_NAME , "fetchLiveVideoThread", e);
				}
				catch ( WebException e )
				{
					// Connection, timeout and cancel failures are closed without logging. Protocol
					// errors are closed and logged. Other statuses are only logged, and the next
					// pass closes them.
					if ( e.Status == WebExceptionStatus.ConnectionClosed
						|| e.Status == WebExceptionStatus.ConnectFailure
						|| e.Status == WebExceptionStatus.Timeout )
					{
						closeStreams(webRequest, webResponse, responseStream);
					}
					else if ( e.Status == WebExceptionStatus.RequestCanceled )
					{
						closeStreams(webRequest, webResponse, responseStream);
					}
					else if( e.Status == WebExceptionStatus.ProtocolError )
					{
						closeStreams(webRequest, webResponse, responseStream);
						CommonLib.logError( MODULE_NAME , "fetchLiveVideoThread - Webexception: ", e.ToString() );
					}
					else
					{
						CommonLib.logError( MODULE_NAME , "fetchLiveVideoThread", e);
					}
				}	
				catch( ArgumentOutOfRangeException e )
				{
					CommonLib.logError( MODULE_NAME , "fetchLiveVideoThread - Point 3: ", e.ToString());
					closeStreams(webRequest, webResponse, responseStream);
				}
				catch( System.Threading.ThreadAbortException)
				{
					closeStreams(webRequest, webResponse, responseStream);
					blLiveBitmapBytesSerial	= null;
					blLiveBitmapBytes		= null;					
					break;
				}
				catch ( Exception e )
				{
					closeStreams(webRequest, webResponse, responseStream);
					CommonLib.logError( MODULE_NAME , "fetchLiveVideoThread - Unknown : ", e.ToString() + "\nimageSizeString: " + strImageSize +
										e.InnerException );
				}
				Thread.Sleep( 5000 );
			}//End of while( true )
		}
		#region private PictureBox mPicThumbNail_Paint( object  sender, PaintEventArgs  e )
		/// <summary>
		/// Draws only while playback is shown with digital PTZ. It scales the whole image buffer
		/// into the thumbnail and outlines the marked region from its top-left and bottom-right
		/// corners. When paused, the main view is refreshed first. Drawing happens under the
		/// control's own lock, the same lock that stopPlayback holds.
		/// </summary>
		private void mPicThumbNail_Paint( object  sender, PaintEventArgs  e )
		{
			try 
			{
				if (mPicThumbNail != null && mGThumbnailGraphics != null && mBMImageBuffer != null)
				{
					if(SHOWLIVEVIDEO.Equals(false) && CommonLib.EPtzType.Digital == PTZType)
					{
						if(PAUSE.Equals(true))
							refreshCurrentImage();

						lock( this )
						{
							mGThumbnailGraphics.DrawImage( mBMImageBuffer, 0,0, mPicThumbNail.Width, mPicThumbNail.Height );
							mGThumbnailGraphics.DrawRectangle( mPThumbnailMarkRectPen,
								mfThumbnailMarkTLX,
								mfThumbnailMarkTLY,
								mfThumbnailMarkBRX - mfThumbnailMarkTLX,
								mfThumbnailMarkBRY - mfThumbnailMarkTLY );
						}

					}
				}		
			}
			catch (Exception e1)
			{
				CommonLib.logError(MODULE_NAME,"mPicThumbNail_Paint", e1);
			}
			
		}
		#endregion /* mPicThumbNail_Paint() */
		/// <summary>
		/// Pads values below 10 with a leading zero, so 7 becomes "07". Negative values also get
		/// the prefix.
		/// </summary>
		private string IntTimeToString( int piTimeVal )
		{
			if( piTimeVal < 10 )
				return "0" + piTimeVal.ToString();
			else
				return piTimeVal.ToString();
		}
		private void handleKeyUp( object sender, KeyEventArgs e)
		{
			TimerPTZ.Stop();
		}
		/// <summary>
		/// Fills 14 slots, indexes 0 to 13, so objIsoMin must hold at least 14 entries. Their order
		/// must also match cmMinIso's items for btnGo_Click.
		/// </summary>
		private void createIsoMinArray()
		{
			objIsoMin[0]			= new IsoMin("1 min",1);
			objIsoMin[1]			= new IsoMin("2 min",2);
			objIsoMin[2]			= new IsoMin("3 min",3);
			objIsoMin[3]			= new IsoMin("4 min",4);
			objIsoMin[4]			= new IsoMin("5 min",5);
			objIsoMin[5]			= new IsoMin("10 min",10);
			objIsoMin[6]			= new IsoMin("15 min",15);
			objIsoMin[7]			= new IsoMin("20 min",20);
			objIsoMin[8]			= new IsoMin("30 min",30);
			objIsoMin[9]			= new IsoMin("45 min",45);
			objIsoMin[10]			= new IsoMin("60 min",60);
			objIsoMin[11]			= new IsoMin("75 min",75);
			objIsoMin[12]			= new IsoMin("90 min",90);
			objIsoMin[13]			= new IsoMin("120 min",120);
		}
		/// <summary>
		/// Cycles FishEyeCam through 0, 1, 2 and back to 0. Any other value is left as it is.
		/// </summary>
		private void btnFishEye_MouseDown(object sender, MouseEventArgs e)
		{
			if (FishEyeCam.Equals(0))
				FishEyeCam	= 1;
			else if (FishEyeCam.Equals(1))
				FishEyeCam  = 2;
			else if (FishEyeCam.Equals(2))
				FishEyeCam = 0;
		}
		#region 	private void ADMpegVideo_Paint(object sender, PaintEventArgs e)
		/// <summary>
		/// Executed when this control is redrawn.
		/// </summary>
		private void ADMpegVideo_Paint(object sender, PaintEventArgs e)
		{			
			try
			{
				// Repaints only when the thumbnail is hidden, a frame buffer exists and playback
				// with digital PTZ is shown. In that case it redraws when paused, or when a
				// container manager exists but has no first image yet.
				if (mPicThumbNail.Visible.Equals(false) && mBMImageBuffer != null)
				{
					if(SHOWLIVEVIDEO.Equals(false) && CommonLib.EPtzType.Digital == PTZType)
					{
						if(PAUSE.Equals(true))
							refreshCurrentImage();
						//if the mobjContainerMgr != null then this function will be called by volume 
						//image manager & controls the display of current image.
						//call of this function for drawing specific time current frame 
						//is not required when volume mgr came into action.
						else if (mobjContainerMgr != null && !mobjContainerMgr.mbFirstImageAvailable)
						{
							refreshCurrentImage();
						}
					}
				}		
			}
			catch (Exception e1)
			{
                CommonLib.logError(MODULE_NAME, "ADMpegVideo_Paint: ", e1);
			}
		}
		#endregion /* ADMpegVideo_Paint() */
		/// <summary>
		/// Requires mBMImageBuffer and mGVideoGraphics to be set. The destination always fills the
		/// control width and iDrawAreaHeight. With zoom active, the zoom rectangle, given in
		/// control coordinates, is scaled to image pixels. Each float is cut to an int before
		/// scaling. For example, TLX 100.7 on a 400-wide control showing an 800-wide image gives
		/// 100 * 800 / 400 = 200.
		/// </summary>
		private void refreshCurrentImage()
		{
			Rectangle	iSrcRect	= new Rectangle(0,0,0,0);
			Rectangle	iDestRect	= new Rectangle(0,0,0,0);

			if (0.0 < mfDZoomValue)
			{
				iSrcRect.X = (int)mfDZoomRectTLX * mBMImageBuffer.Width / this.Width;
				iSrcRect.Y = (int)mfDZoomRectTLY * mBMImageBuffer.Height / iDrawAreaHeight;
				iSrcRect.Width = (int)mfDZoomRectWidth * mBMImageBuffer.Width / this.Width;
				iSrcRect.Height = (int)mfDZoomRectHeight * mBMImageBuffer.Height / iDrawAreaHeight;
			}
			else
			{
				iSrcRect.X = iSrcRect.Y = 0;
				iSrcRect.Width = mBMImageBuffer.Width;
				iSrcRect.Height = mBMImageBuffer.Height;
			}
			iDestRect.X = iDestRect.Y = 0;
			iDestRect.Width = this.Width;
			iDestRect.Height = iDrawAreaHeight;

			mGVideoGraphics.DrawImage(mBMImageBuffer, 
				iDestRect,
				iSrcRect,
				GraphicsUnit.Pixel);
		}
		private void liveStreamLoaded()
		{
			liveStreamLoadedCallback();
		}
		private void liveStreamLoadedCallback()
		{
			//
			//					launch display thread
			//
			veMpeg4DecoderCtrl1.startDecoding(mRTSPUrl);			
			// The display thread is created before the stop flag is cleared. The flag is cleared,
			// under the same lock the display side uses, before Start, so the new thread never
			// sees an old stop request.
			mTDisplayThread		= new Thread( new ThreadStart( displayLiveVideoThread ) );
			mTDisplayThread.Name= "displayLiveVideoThread";
						
			CommonLib.logDebugInfo( VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, MODULE_NAME, "liveStreamLoadedCallback",
				"Display thread " + mTDisplayThread.ManagedThreadId.ToString() + " started" );
			lock ( mOLiveDisplaySync )
			{
				mStopLiveDisplay= false;														
			}
			mTDisplayThread.Start();
			bPlayingVideo			= true;
			showStatus(false);			
			// The health timer starts only once the display thread is running. The load status is
			// set to succeeded last.
			mLiveViewHealthTimer.Enabled = true;
			lock ( mOLiveDisplaySync )
			{
				mIsLiveStreamLoaded	= eSTREAM_LOAD_STATUS.STREAM_LOAD_SUCCEEDED;						
			}
		}
		private void liveStreamLoadingFailed()
		{
			liveStreamLoadingFailedCallback();
		}
		/// <summary>
		/// Raises the abort flag for the loader, clears the decoder's buffers and records the
		/// failure under mOLiveDisplaySync, so readers of mIsLiveStreamLoaded see a consistent
		/// state.
		/// </summary>
		private void liveStreamLoadingFailedCallback()
		{
			mAbortLiveStreamLoadThread		= true;
			veMpeg4DecoderCtrl1.resetBuffers();
			lock ( mOLiveDisplaySync )
			{
				mIsLiveStreamLoaded			= eSTREAM_LOAD_STATUS.STREAM_LOAD_FAILED;
			}
		}
	}//End of public class ADMpegVideo
}//End of namespace VideoControls
