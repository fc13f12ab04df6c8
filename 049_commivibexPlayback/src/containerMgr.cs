using System;
using System.Threading;
using PelneMex.VideoControls;

namespace com.mivibex.Playback
{
	/// <summary>
	/// Keeps the recording coming from the NVR for dispVideoMultiBuffThread: two containers of
	/// BUFFERSIZE seconds each, one played while the other fills with the span after it, in the
	/// direction of play.
	/// </summary>
	internal class containerMgr
	{
		private const int NOOFCONTAINERS = 2;

		private PelreTec mobjParentControl;
		internal string msZerverIP;
		internal string msUserName;
		internal string msPassword;
		internal int miCamIndex;
		internal int miFps;
		internal int BUFFERSIZE;

		private containerData[] mContainers = new containerData[NOOFCONTAINERS];
		private int CurrContainerId;
		private DateTime mdtNextFetchTime;				//Start of the span the next refill fetches
		private bool bForward;

		internal volatile bool mbFirstImageAvailable;	//The first container has been fetched
		internal object mOFetchSync = new object();

		public containerMgr(PelreTec parentCtrl, string pstrZerverIP, string pstrUserName, string pstrPassword, int piCamIndex,
			int piFps, DateTime pdtStartTime, DateTime pdtEndTime, bool pbForward)
		{
			mobjParentControl = parentCtrl;
			msZerverIP = pstrZerverIP;
			msUserName = pstrUserName;
			msPassword = pstrPassword;
			miCamIndex = piCamIndex;
			miFps = piFps;
			BUFFERSIZE = parentCtrl.BUFFERSIZE;
			bForward = pbForward;
			for (int i = 0; i < NOOFCONTAINERS; i++)
			{
				mContainers[i] = new containerData(this, parentCtrl, i);
			}
			startFetching(pdtStartTime);
		}

		/// <summary>
		/// A change of direction refetches from the second on display onwards in the new direction.
		/// </summary>
		public bool FORWARD
		{
			get { return bForward; }
			set
			{
				if (bForward == value)
					return;
				DateTime dtFrom = mContainers[CurrContainerId].currentTime();
				bForward = value;
				clearBuffers();
				startFetching(dtFrom.AddSeconds(bForward ? 1 : -1));
			}
		}

		private void startFetching(DateTime pdtFrom)
		{
			CurrContainerId = 0;
			mdtNextFetchTime = pdtFrom;
			for (int i = 0; i < NOOFCONTAINERS; i++)
			{
				fetchNextInto(mContainers[i]);
			}
		}

		private void fetchNextInto(containerData objContainer)
		{
			// Played backwards, a container holds the BUFFERSIZE seconds that end at the fetch time.
			objContainer.fetchVideo(bForward ? mdtNextFetchTime : mdtNextFetchTime.AddSeconds(1 - BUFFERSIZE), bForward);
			mdtNextFetchTime = mdtNextFetchTime.AddSeconds(bForward ? BUFFERSIZE : -BUFFERSIZE);
		}

		internal secondData getNext()
		{
			return getSecond(true);
		}

		internal secondData getPrev()
		{
			return getSecond(false);
		}

		/// <summary>
		/// The next second in the given direction; waits while its container is fetched. When the
		/// display thread is told to stop, an empty second comes back.
		/// </summary>
		private secondData getSecond(bool pbForward)
		{
			while (!mobjParentControl.bAbortDisplayThread)
			{
				containerData objContainer = mContainers[CurrContainerId];
				lock (mOFetchSync)
				{
					while (!objContainer.IsFetchComplete && !mobjParentControl.bAbortDisplayThread)
					{
						Monitor.Wait(mOFetchSync);
					}
				}
				if (mobjParentControl.bAbortDisplayThread)
					break;
				secondData objSecond = pbForward ? objContainer.getNext() : objContainer.getPrev();
				if (objSecond != null)
					return objSecond;
				//This container is played out: it fetches the span after the other one's
				fetchNextInto(objContainer);
				CurrContainerId = (CurrContainerId + 1) % NOOFCONTAINERS;
			}
			return new secondData();
		}

		internal void OnDataFetched(containerData objContainer)
		{
			lock (mOFetchSync)
			{
				Monitor.PulseAll(mOFetchSync);
			}
			if (objContainer.ContainerId == 0 && !mbFirstImageAvailable)
			{
				lock (mobjParentControl.mOImageSync)
				{
					mbFirstImageAvailable = true;
					Monitor.PulseAll(mobjParentControl.mOImageSync);
				}
			}
		}

		/// <summary>
		/// Wakes a display thread that waits for a container, so it can see that it should stop.
		/// </summary>
		public void pulseFetchSync()
		{
			lock (mOFetchSync)
			{
				Monitor.PulseAll(mOFetchSync);
			}
		}

		public void clearBuffers()
		{
			foreach (containerData objContainer in mContainers)
			{
				objContainer.clearContainer();
			}
		}
	}
}
