using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using PelneMex.VideoControls;

namespace com.mivibex.Playback
{
	/// <summary>
	/// BUFFERSIZE seconds of recording, fetched on a thread of its own from the NVR's
	/// imageSequenceSearch CGI (a multipart JPEG stream, each part with Content-Length and a
	/// Pragma "time;sequence;copies").
	/// </summary>
	internal class containerData
	{
		private const int SERVERTIMEOUT = 30000;
		private const int PRAGMA_TIME = 0;
		private const int PRAGMA_SEQ = 1;
		private const int PRAGMA_COPIES = 2;
		private const int MAX_FRAME_RATE = 30; //slots in a secondData

		private containerMgr mobjManager;
		private PelreTec mobjParentControl;
		private secondData[] alBuffer = new secondData[0];
		private int iCurrPtr;							//Index of the second last handed out
		private volatile bool bFetchComplete;
		private volatile bool mAbortContainerFetch;
		private Thread mTFetchThread;
		private HttpWebRequest mWebRequest;
		internal DateTime mdtCurrFetchTime;				//First second of the span
		internal int ContainerId;

		public containerData(containerMgr Manager, PelreTec parentCtrl, int piContainerId)
		{
			mobjManager = Manager;
			mobjParentControl = parentCtrl;
			ContainerId = piContainerId;
		}

		public bool IsFetchComplete
		{
			get { return bFetchComplete; }
		}

		internal void fetchVideo(DateTime pdtStart, bool pbForward)
		{
			clearContainer();
			mdtCurrFetchTime = pdtStart;
			secondData[] alSeconds = new secondData[mobjManager.BUFFERSIZE];
			for (int i = 0; i < alSeconds.Length; i++)
			{
				alSeconds[i] = new secondData();
				alSeconds[i].TIME = pdtStart.AddSeconds(i);
			}
			alBuffer = alSeconds;
			iCurrPtr = pbForward ? -1 : alSeconds.Length;
			mAbortContainerFetch = false;
			mTFetchThread = new Thread(containerFetchVideoThread);
			mTFetchThread.Name = "containerFetchVideoThread";
			mTFetchThread.IsBackground = true;
			mTFetchThread.Start();
		}

		/// <summary>
		/// The next second, or null when the container is played out.
		/// </summary>
		internal secondData getNext()
		{
			if (iCurrPtr + 1 >= alBuffer.Length)
				return null;
			return alBuffer[++iCurrPtr];
		}

		internal secondData getPrev()
		{
			if (iCurrPtr - 1 < 0)
				return null;
			return alBuffer[--iCurrPtr];
		}

		/// <summary>
		/// The time of the second last handed out (the span's start before any).
		/// </summary>
		internal DateTime currentTime()
		{
			return mdtCurrFetchTime.AddSeconds(Math.Max(0, Math.Min(iCurrPtr, alBuffer.Length - 1)));
		}

		/// <summary>
		/// Stops a fetch under way; the container stays incomplete until it is fetched again.
		/// </summary>
		internal void clearContainer()
		{
			mAbortContainerFetch = true;
			bFetchComplete = false;
			HttpWebRequest webRequest = mWebRequest;
			if (webRequest != null)
				webRequest.Abort();
			// Under Mono the request's Abort does not always wake a Read under way, which then ends only
			// at the 5-minute ReadWriteTimeout: a fetch thread still there after a second is aborted.
			if (mTFetchThread != null && mTFetchThread != Thread.CurrentThread && !mTFetchThread.Join(1000))
			{
				mTFetchThread.Abort();
				mTFetchThread.Join();
			}
			mTFetchThread = null;
		}

		private void containerFetchVideoThread()
		{
			HttpWebResponse webResponse = null;
			Stream responseStream = null;
			try
			{
				DateTime dtEnd = mdtCurrFetchTime.AddSeconds(alBuffer.Length - 1);
				string strUrl = PelneMex.CommonLib.ProtocolPrefix + mobjManager.msZerverIP + "/vz-cgi/imageSequenceSearch?camIndex=" + mobjManager.miCamIndex
					+ "&fpsLimit=" + mobjManager.miFps + "&useRLE=1"
					+ "&year=" + mdtCurrFetchTime.Year + "&month=" + mdtCurrFetchTime.Month + "&day=" + mdtCurrFetchTime.Day
					+ "&hour=" + mdtCurrFetchTime.Hour + "&minute=" + mdtCurrFetchTime.Minute
					+ "&startSec=" + mdtCurrFetchTime.Second + "&endSec=" + dtEnd.Second
					+ "&downsample=" + (mobjParentControl.IsDownsample ? 1 : 0) + "&downsampleWidth=" + mobjParentControl.DownsampleWidth;
				HttpWebRequest webRequest = (HttpWebRequest)WebRequest.Create(strUrl);
				webRequest.PreAuthenticate = true;
				webRequest.Credentials = new NetworkCredential(mobjManager.msUserName, mobjManager.msPassword);
				webRequest.Headers.Add("Authorization", "basic " + Convert.ToBase64String(Encoding.ASCII.GetBytes(mobjManager.msUserName + ":" + mobjManager.msPassword)));
				webRequest.Timeout = SERVERTIMEOUT;
				webRequest.Pipelined = false;
				webRequest.KeepAlive = false;
				mWebRequest = webRequest;
				if (mAbortContainerFetch)
					return;
				webResponse = (HttpWebResponse)webRequest.GetResponse();
				responseStream = webResponse.GetResponseStream();

				string strHeaders;
				byte[] image;
				while (!mAbortContainerFetch && (image = PelreTec.readMultipartImage(responseStream, out strHeaders)) != null)
				{
					string[] sSplitVal = mobjParentControl.getPragma(strHeaders);
					if (sSplitVal == null)
						continue;
					DateTime dtTime = DateTime.Parse(sSplitVal[PRAGMA_TIME]);
					int iSec = (int)Math.Floor((dtTime - mdtCurrFetchTime).TotalSeconds);
					int iSeq = Int32.Parse(sSplitVal[PRAGMA_SEQ]);
					if (iSec < 0 || iSec >= alBuffer.Length || iSeq < 0 || iSeq >= MAX_FRAME_RATE)
						continue;
					imageData objImageData = new imageData();
					objImageData.IMAGEBYTES = image;
					objImageData.TIME = dtTime;
					objImageData.SEQUENCE = sSplitVal[PRAGMA_TIME] + "-" + sSplitVal[PRAGMA_SEQ];
					objImageData.COPIES = Int32.Parse(sSplitVal[PRAGMA_COPIES]);
					secondData objSecond = alBuffer[iSec];
					if (objSecond.SECDATAPRESENT)
						objSecond.NoOfFrames++;
					objSecond.SECDATAPRESENT = true;
					objSecond.AddImageData(iSeq, objImageData);
				}
			}
			catch (WebException e)
			{
				//A span without recording is answered 404: its seconds stay empty
				if (!mAbortContainerFetch && e.Status != WebExceptionStatus.ProtocolError)
					mobjParentControl.logError("containerFetchVideoThread: " + e.ToString());
			}
			catch (Exception e)
			{
				if (!mAbortContainerFetch)
					mobjParentControl.logError("containerFetchVideoThread: " + e.ToString());
			}
			finally
			{
				mWebRequest = null;
				if (responseStream != null)
					responseStream.Close();
				if (webResponse != null)
					webResponse.Close();
				if (!mAbortContainerFetch)
				{
					bFetchComplete = true;
					mobjManager.OnDataFetched(this);
				}
			}
		}
	}
}
