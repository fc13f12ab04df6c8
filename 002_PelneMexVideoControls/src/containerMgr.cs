using System;
using System.Collections;
using System.Threading;
using System.Diagnostics;
using PelneMex;

using JaldeVan;

namespace PelneMex.VideoControls
{
    /// <summary>
    /// Rotates iNoOfContainers containers, each covering BUFFERSIZE seconds. miCurrFetchSec tracks
    /// the start second of the most recently launched fetch.
    /// </summary>
    internal class containerMgr
    {
        /*	This class is responsible for maintaining the array of containers used to fill video
		*/

        private const int FIRSTCONTAINER = 0;			//Container to be filled first
        private const int DURATION_CLIP_WHEN_OFFSET_OUT_OF_RANGE = 5; //The duration to be kept at the end of the input file where stated offset is external i.e. 
        //beyond the source clip duration

        private int BUFFERSIZE;							//Seconds to hold in each container

        internal Hashtable htContainers;				//Hash table containing containers
        private DateTime mdtCurrFetchTime;				//Current Start time for fetching
        private DateTime mdtPbStartTime;				//Stream Playback Start Time
        private int FPS;                                //Frames per Second

        private ADMpegVideo mobjParentControl;

        internal bool mbFirstImageAvailable;				//Indicated fetched data for first container is available
        internal bool mbDataFetched;					//Indicates if first fetch is over

        private containerData CurrContainer;			//Reference to container object on which action was invoked
        private int CurrContainerId;					//Run Time Container Identifier
        internal object mOFetchSync;							//Mutex object for fetch called
        private bool mbEndOfFileReached = false;			//Flag to indicate if EOF has been reached
        public int miCurrFetchSec;							//Current second wrt which fetching starts

        //Following property depends on private vars bForward, iNoOfContainers and BUFFERSIZE
        //Performs the actions to refresh the container building in either direction.
        public bool FORWARD
        {
            get { return bForward; }
            set
            {
                bForward = value;

                //Check to avoid null reference
                if (CurrContainer == null)
                {
                    return;
                }

                miCurrFetchSec = CurrContainer.miCurrFetchSec;
                int refContainerNo;
                for (int i = 0; i < iNoOfContainers; i++)
                {
                    if (i != CurrContainerId)
                    {
                        ((containerData)htContainers[i]).clearContainer();
                    }
                }
                if (bForward)
                {//Forward
                    for (int i = CurrContainerId + 1; i < iNoOfContainers; i++)
                    {
                        miCurrFetchSec = miCurrFetchSec + BUFFERSIZE;
                        containerData tmpContainer = (containerData)htContainers[i];
                        tmpContainer.fetchVideo(miCurrFetchSec, FORWARD);
                    }
                    for (int i = 0; i < CurrContainerId; i++)
                    {
                        miCurrFetchSec = miCurrFetchSec + BUFFERSIZE;
                        containerData tmpContainer = (containerData)htContainers[i];
                        tmpContainer.fetchVideo(miCurrFetchSec, FORWARD);
                    }
                }
                else
                {
                    for (int i = CurrContainerId - 1; i >= 0; i--)
                    {
                        containerData tmpContainer = (containerData)htContainers[i];
                        miCurrFetchSec = miCurrFetchSec - BUFFERSIZE;
                        tmpContainer.fetchVideo(miCurrFetchSec, FORWARD);
                    }
                    // The loop wraps round from the last container down to CurrContainerId + 1,
                    // so that container is also refetched in backward mode.
                    for (int i = iNoOfContainers - 1; i > CurrContainerId; i--)
                    {
                        miCurrFetchSec = miCurrFetchSec - BUFFERSIZE;
                        containerData tmpContainer = (containerData)htContainers[i];
                        tmpContainer.fetchVideo(miCurrFetchSec, FORWARD);
                    }
                }
            }
        }

        public void clearBuffers()
        {
            if (htContainers != null)
            {
                foreach (int i in htContainers.Keys)
                {
                    ((containerData)htContainers[i]).clearContainer();
                }
            }
        }

        //.........constructors...............

        internal int iNoOfContainers = 2;			//No of containers to be built at any given time
        private bool bForward = true;
        public int miTotalSeconds = 60;             //Duration

        public containerMgr()
        {
        }

        //Constructor
        public containerMgr(ADMpegVideo parentCtrl,
            DateTime pdtPbStartTime, int offset, string strFileName, bool pbForward)
        {
            //Variable initialization
            mOFetchSync = new Object();
            bForward = pbForward;
            int i;

            BUFFERSIZE = parentCtrl.BUFFERSIZE;
            mobjParentControl = parentCtrl;
            htContainers = new Hashtable(iNoOfContainers);
            mbEndOfFileReached = false; // Setting this flag here ensures that on EOF the next connections made are played
            mbFirstImageAvailable = false;

            // A failed load or an out-of-range offset sets AbortPlayback and returns before any
            // container exists. htContainers is then empty and CurrContainer is null.
            if (mobjParentControl.veMpeg4DecoderCtrl1.loadFile(strFileName, parentCtrl.Width, parentCtrl.Height) == false)
            {//Bad Mp4 file
                mobjParentControl.AbortPlayback = true;
                mobjParentControl.eAbortCause = ADMpegVideo.ePLAYBACK_ABORT.BAD_MP4_FILE;

                return;
            }

            Debug.WriteLine("TotalFrames:" + mobjParentControl.veMpeg4DecoderCtrl1.TotalFrames);
            Debug.WriteLine("FileFrameRate:" + mobjParentControl.veMpeg4DecoderCtrl1.FileFrameRate);

            miTotalSeconds = Convert.ToInt32(Math.Ceiling(mobjParentControl.veMpeg4DecoderCtrl1.TotalSeconds));
            
            //If offset is greater than or equal to the stated playback cilp length
            if ((offset >= miTotalSeconds))
            {//Offset out of range
                mobjParentControl.AbortPlayback = true;
                mobjParentControl.eAbortCause = ADMpegVideo.ePLAYBACK_ABORT.OFFSET_OUT_OF_RANGE;

                return;
            }

            //To perform the decoding.
            lock (mobjParentControl.mODecodeSync)
            {
                mobjParentControl.mIsDecoderStopped = false;
            }

            for (i = 0; i < iNoOfContainers; i++)
            {
                containerData obj;
                obj = new containerData(mobjParentControl, this, BUFFERSIZE);
                obj.FinFetchingData += new containerData.FinFetchingDataHandler(OnDataFetched);
                obj.ContainerId = i;
                htContainers.Add(i, obj);
            }

            int counter = 0;
            //Set container data for the first fetch
            mdtPbStartTime = pdtPbStartTime;
            miCurrFetchSec = offset;
            if (FORWARD)
            {//Forward Mode

                for (int j = 0; j < iNoOfContainers; j++)
                {
                    containerData tmpContainer = (containerData)htContainers[j];

                    if (j != FIRSTCONTAINER)
                    {
                        mdtCurrFetchTime = mdtCurrFetchTime.AddSeconds(BUFFERSIZE);
                        miCurrFetchSec = miCurrFetchSec + BUFFERSIZE;
                    }
                    else
                    {
                        // counter is always 0 here, so this branch never runs.
                        if (counter > 0)
                        {
                            tmpContainer.iCurrPtr = counter - 1;
                            tmpContainer.IsContainerPtrSet = true; 
                        }
                    }

                    tmpContainer.mdtPbStartTime = pdtPbStartTime;

                    //fetch video in a new object, does not recreate container object
                    tmpContainer.fetchVideo(miCurrFetchSec, FORWARD);
                    String strTmp = DateTime.Now.ToLongTimeString() + DateTime.Now.Millisecond + ": Container " + j + " fetchVideo launched";
                    Debug.WriteLine(strTmp);
                }


            }
            else
            {
                //Backward Mode
                //Ensures that the end of media is captured. 
                miCurrFetchSec = miTotalSeconds - BUFFERSIZE; //Starting offset is total time less buffer size.

                containerData container = (containerData)htContainers[FIRSTCONTAINER];
                container.mdtPbStartTime = pdtPbStartTime;
                container.fetchVideo(miCurrFetchSec, FORWARD);
                for (int j = iNoOfContainers - 1; j > FIRSTCONTAINER; j--)
                {
                    miCurrFetchSec = miCurrFetchSec - BUFFERSIZE;
                    containerData tmpContainer = (containerData)htContainers[j];
                    tmpContainer.mdtPbStartTime = pdtPbStartTime;
                    tmpContainer.fetchVideo(miCurrFetchSec, FORWARD);
                }

            }

            CurrContainerId = FIRSTCONTAINER;
            CurrContainer = (containerData)htContainers[CurrContainerId];
        }

        /// <summary>
        /// Runs on the fetch thread. It wakes readers waiting on the first image or on a fetch, and
        /// releases the decoder claim so the next queued container can decode.
        /// </summary>
        private void OnDataFetched(object sender, bool value1)
        {
            containerData objData = (containerData)sender;

            String strTmp = DateTime.Now.ToLongTimeString() + DateTime.Now.Millisecond + ": Container " + objData.ContainerId + " decoding done";
            Debug.WriteLine(strTmp);
            if (objData.ContainerId.Equals(FIRSTCONTAINER))
            {//First image is available for display in player
                lock (mobjParentControl.mOImageSync)
                {
                    mbFirstImageAvailable = true;
                    Monitor.PulseAll(mobjParentControl.mOImageSync);
                }
            }

            //Wake up the next wait request
            lock (mOFetchSync)
            {
                Monitor.PulseAll(mOFetchSync);
            }

            lock (mobjParentControl.mODecodeSync)
            {
                //Reset the decoding mutex
                mobjParentControl.mIsDecoding = false;
                Monitor.PulseAll(mobjParentControl.mODecodeSync);
            }
        }

        /// <summary>
        /// Blocks until data is ready, then moves to the next container when the current one is
        /// exhausted. The exhausted container is refilled with the span after the latest fetch.
        /// Once miCurrFetchSec reaches miTotalSeconds, the decoder is stopped and
        /// EndOfFileReachedException is thrown.
        /// </summary>
        internal secondData getNext()
        {//returns the required second data

            secondData objSecond;
            while (true)
            {
                try
                {
                    objSecond = CurrContainer.getNext();

                }
                catch (EndOfBufferException)
                {//current container is out of data
                    //check if end of playback is neared or if data for required second is already fetched.	
                    if (miCurrFetchSec < miTotalSeconds)
                    {
                        miCurrFetchSec = miCurrFetchSec + BUFFERSIZE;
                        CurrContainer.clearContainer();
                        CurrContainer.fetchVideo(miCurrFetchSec, FORWARD);
                    }
                    else
                    {//End of file is reached in the forward direction.

                        // The decoder is stopped only after any running decode finishes.
                        // mIsDecoderStopped makes later fetch threads exit without decoding.
                        lock (mobjParentControl.mODecodeSync)
                        {
                            while (mobjParentControl.mIsDecoding)
                            {
                                Monitor.Wait(mobjParentControl.mODecodeSync);
                            }
                            mobjParentControl.veMpeg4DecoderCtrl1.stopDecoding();

                            mobjParentControl.mIsDecoderStopped = true;
                            Monitor.PulseAll(mobjParentControl.mODecodeSync);
                        }

                        mbEndOfFileReached = true;
                        //Clear container
                        CurrContainer.clearContainer();
                        throw new EndOfFileReachedException(CurrContainerId);

                    }

                    //Check if next container is available
                    CurrContainerId = (CurrContainerId + 1) % iNoOfContainers;
                    CurrContainer = (containerData)htContainers[CurrContainerId];

                    continue;
                }
                catch (StillFetchingDataException)
                {//Wait till current container is fetched
                    lock (mOFetchSync)
                    {
                        while (!CurrContainer.IsFetchComplete)
                        {
                            Monitor.Wait(mOFetchSync);
                        }
                    }
                    continue;
                }
                break;
            }

            return objSecond;
        }//End getNext

        /// <summary>
        /// This is the mirror of getNext. Refills step back BUFFERSIZE seconds while miCurrFetchSec
        /// is 0 or more. A value of exactly -1 takes one extra step without refetching. Any lower
        /// value ends playback.
        /// </summary>
        internal secondData getPrev()
        {//returns the required second data

            secondData objSecond;
            int intPrev;

            while (true)
            {
                try
                {
                    objSecond = CurrContainer.getPrev();

                }
                catch (EndOfBufferException)
                {//current container is out of data
                    if (miCurrFetchSec >= 0)
                    {//check if start of playback is neared				
                        miCurrFetchSec = miCurrFetchSec - BUFFERSIZE;
                        CurrContainer.clearContainer();
                        CurrContainer.fetchVideo(miCurrFetchSec, FORWARD);
                    }
                    else if (miCurrFetchSec == -1)
                    {
                        miCurrFetchSec = miCurrFetchSec - BUFFERSIZE;
                    }
                    else
                    {//This is the case where the containers are at the start-of-file. Playback should come to a stop.
                        //Or the file requested has only one second of data.
                        lock (mobjParentControl.mODecodeSync)
                        {
                            while (mobjParentControl.mIsDecoding)
                            {
                                Monitor.Wait(mobjParentControl.mODecodeSync);
                            }
                            mobjParentControl.veMpeg4DecoderCtrl1.stopDecoding();
                            mobjParentControl.mIsDecoderStopped = true;
                            Monitor.PulseAll(mobjParentControl.mODecodeSync);
                        } 

                        mbEndOfFileReached = true;
                        //Clear container
                        CurrContainer.clearContainer();
                        throw new EndOfFileReachedException(CurrContainerId);

                    }
                    intPrev = CurrContainerId - 1;
                    if ((intPrev >= 0))
                    {
                        CurrContainerId = intPrev;
                    }
                    else
                    {
                        CurrContainerId = iNoOfContainers - 1;
                    }

                    CurrContainer = (containerData)htContainers[CurrContainerId];
                    continue;
                }
                catch (StillFetchingDataException)
                {//Wait till current container is fetched
                    lock (mOFetchSync)
                    {
                        while (!CurrContainer.IsFetchComplete)
                        {
                            Monitor.Wait(mOFetchSync);
                        }
                    }
                    continue;
                }
                break;
            }

            return objSecond;
        }//End getPrev
    }
}
