using System;
using System.Diagnostics;
using System.Collections;
using System.IO;
using System.Net;
using System.Windows.Forms;
using System.Drawing;
using System.Threading;
using PelneMex;


namespace PelneMex.VideoControls
{
    /// <summary>
    /// Holds BUFFERSIZE seconds of decoded frames for one span of the file. Only one container
    /// decodes at a time, through the shared decoder guarded by the parent's mODecodeSync and
    /// mIsDecoding.
    /// </summary>
    internal class containerData
    {
        private const int SERVERTIMEOUT = 30000;
        private const int PRAGMA_TIME = 0;
        private const int PRAGMA_SEQ = 1;
        private const int PRAGMA_COPIES = 2;
        private const string CONTENT_LENGTH_HEADER_PREFIX = "Content-Length: ";
        private const string PRAGMA_HEADER_PREFIX = "Pragma: ";
        private const int MAX_FRAME_RATE = 30; //Frame rate above 30 usually incorrect

        private ArrayList alBuffer;							//array of class secondData contaning images of one second
        private int BUFFERSIZE;									//array size

        private bool bFetchComplete;						//Flag to indicate if fetching is complete
        private bool bDirectionChanged;						//Flag to indicate if Container ptrs were forcibly setn.

        private ADMpegVideo mobjParentControl;					//contains parent object pointer to enable access to variables in parent control
        private containerMgr mobjManager; 								//contains manager object pointer to enable access to variables in manager object
        private int CamIndex;
        private bool IsDownsample;								//Stream is in Downsample Mode

        private Thread mTFetchThread;							//Thread object of fetch thread
        internal volatile bool mAbortContainerFetch;			//Flag to abort fetch during playback mode change

        internal DateTime mdtCurrFetchTime;						//Current start time for which container is fetching data
        internal DateTime mdtPbStartTime;						//PbStart time of stream

        internal int miCurrFetchSec;							//Start Second from which container data is filled
        private bool bContainerPtrSet = false;					//Indicate if container ptr was set.
        private bool bSeekForward = true;						//Indicate the direction of container fills

        /// <summary>
        /// Forward reads pre-increment, so -1 makes the first getNext return slot 0. Backward reads
        /// pre-decrement, so BUFFERSIZE makes the first getPrev return the last slot.
        /// </summary>
        internal int iCurrPtr = -1;								//Contains the array ptr number for the next call.

        private int iContainerId = -1;							//Id of container

        private int DownsampleWidth = 160;	//Width of downsampled image
        private string msProtocolPrefix = PelneMex.CommonLib.ProtocolPrefix;//Stores : http or https

        public event FinFetchingDataHandler FinFetchingData;
        public delegate void FinFetchingDataHandler(object sender, bool value);
        /// <summary>
        /// The second argument is ignored, and listeners always receive true.
        /// </summary>
        protected virtual void OnFinFetchingData(object sender, bool value1)
        {//event throws when thread finishes fetching data
            if ((FinFetchingData != null))
            {
                FinFetchingData(sender, true);
            }
        }

        public bool IsFetchComplete
        {
            get { return bFetchComplete; }
            set { bFetchComplete = value; }
        }

        public int ContainerSize
        {
            get { return BUFFERSIZE; }
            set { BUFFERSIZE = value; }
        }

        public int ContainerId
        {
            get { return iContainerId; }
            set { iContainerId = value; }
        }

        public bool IsContainerPtrSet
        {
            get { return bContainerPtrSet; }
            set { bContainerPtrSet = value; }
        }

        public containerData(ADMpegVideo parentCtrl, containerMgr Manager, int piNoOfSeconds)
        {//constructor

            mobjParentControl = parentCtrl;
            mobjManager = Manager;

            //set buffer size for one second of data
            BUFFERSIZE = piNoOfSeconds;

            alBuffer = new ArrayList(BUFFERSIZE);
            for (short i = 0; i < BUFFERSIZE; i++)
            {
                secondData objSecond = new secondData();
                alBuffer.Add(objSecond);
            }
            mAbortContainerFetch = false;
        }
        /// <summary>
        /// Throws StillFetchingDataException while a fetch is running, and EndOfBufferException
        /// once the pointer passes the last slot. The pointer still advances when the end is hit,
        /// so a later call also throws.
        /// </summary>
        public secondData getNext()
        {//returns next second of data from the buffer

            if (bFetchComplete)
            {
                iCurrPtr++;
                if ((iCurrPtr < BUFFERSIZE))
                {
                    if (alBuffer != null)
                    {
                        if (iCurrPtr < alBuffer.Count)
                        {
                            return (secondData)(alBuffer[iCurrPtr]);
                        }
                    }
                    CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, "WeldeTec", "getNext()", "Sec: " + iCurrPtr + " Start sec " + miCurrFetchSec);
                }

                throw new EndOfBufferException();

            }
            else
            {
                throw new StillFetchingDataException();
            }
        }
        /// <summary>
        /// This mirrors getNext. The pointer keeps decrementing past zero, and each call then
        /// throws EndOfBufferException.
        /// </summary>
        public secondData getPrev()
        {//returns prev second of data from the buffer

            if (bFetchComplete)
            {
                iCurrPtr--;
                if ((iCurrPtr >= 0))
                {
                    if (alBuffer != null)
                    {
                        if (iCurrPtr < alBuffer.Count)
                        {
                            return (secondData)(alBuffer[iCurrPtr]);
                        }
                    }
                    CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, "WeldeTec", "getPrev()", "Sec: " + iCurrPtr + " Start sec " + miCurrFetchSec);
                }

                throw new EndOfBufferException();

            }
            else
            {
                throw new StillFetchingDataException();
            }
        }
        /// <summary>
        /// The fetch thread is joined before bitmaps are disposed, so it cannot write into a bitmap
        /// being freed. After Clear the buffer is empty until initSecondData runs, and getNext then
        /// throws EndOfBufferException. The display thread (at the end of a container) and the UI
        /// thread (stopPlayback, FORWARD) can clear one container at once; the lock lets only one
        /// of them dispose the bitmaps.
        /// </summary>
        public void clearContainer()
        {//clears all second data in the container object
            lock (alBuffer)
            {
                mAbortContainerFetch = true;

                if (mTFetchThread != null)
                {
                    mTFetchThread.Join();
                    mTFetchThread = null;
                }

                for (int i = 0; i < alBuffer.Count; i++)
                {
                    if (alBuffer[i] != null)
                    {
                        ((secondData)(alBuffer[i])).DisposeImageData();
                    }
                }
                alBuffer.Clear();
            }
        }
        internal void fetchVideo(int startPtr, bool bForward)
        {//fetches video for the required seconds and fills container obj with image data
            /*StartPtr = Offset in Seconds from start
             * bForward varaible indicates if seek is forward or backward
            */
            bSeekForward = bForward;
            // A pointer preset by the manager is used once and then reset here. Otherwise the
            // pointer is placed just outside the buffer on the side reads will start from.
            if (IsContainerPtrSet)
            {//Value was user set
                IsContainerPtrSet = false;
            }
            else
            {
                if (bForward)
                {
                    iCurrPtr = -1;
                }
                else
                {
                    iCurrPtr = BUFFERSIZE;
                }
            }


            //Abort previous launch if any
            if (mTFetchThread != null)
            {
                // The previous fetch thread must finish before the flag is cleared, or it might
                // never see the abort request.
                mAbortContainerFetch = true;
                mTFetchThread.Join();
            }
            mAbortContainerFetch = false;
            // Cleared only after the join: the previous thread marks its own fetch complete as it
            // ends, which must not count for this one.
            bFetchComplete = false;

            // A span lying wholly before second 0 (for example startPtr -10 with BUFFERSIZE 5)
            // starts no thread. bFetchComplete then stays false, and readers wait for this
            // container.
            if ((startPtr < 0) && (Math.Abs(startPtr) >= BUFFERSIZE))
            {
                return;
            }
            else
            {
                //Launch fetch in new thread
                mTFetchThread = new Thread(new ParameterizedThreadStart(containerFetchVideoThread));
                mTFetchThread.Name = "fetchVideoThread";
                mTFetchThread.IsBackground = true;
                mTFetchThread.Start(startPtr);
            }

        }
        /// <summary>
        /// This is the thread body. It waits for the shared decoder, claims it by setting
        /// mIsDecoding, decodes the span, and then fills the buffer. mIsDecoding is released by the
        /// manager's OnDataFetched handler, or by the abort handler.
        /// </summary>
        private void containerFetchVideoThread(object startPtr)
        {//Thread function for fetching video
            int iStartSec = -1;
            int iStartingSec = (int)startPtr;
            int fps;
            try
            {
                //To start the subsequent containers only after the first container gets filled.
                if ((ContainerId != 0) && (mobjManager.mbFirstImageAvailable.Equals(false)))
                {
                    System.Threading.Thread.Sleep(1000);
                }

                lock (mobjParentControl.mODecodeSync)
                {
                    while (mobjParentControl.mIsDecoding)
                    {// Wait until the decoder finishes decoding current container
                        System.Threading.Monitor.Wait(mobjParentControl.mODecodeSync);
                    }
                    if (mobjParentControl.mIsDecoderStopped)
                    {
                        return;
                    }
                    mobjParentControl.mIsDecoding = true;
                    // A negative start is clamped to 0. The end passed to the decoder still uses
                    // the unclamped start. For example, start -3 with BUFFERSIZE 5 decodes seconds
                    // 0 to 2.
                    miCurrFetchSec = iStartSec = (iStartingSec < 0 ? 0 : iStartingSec);
                    CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, "WeldeTec", "containerFetchVideoThread", "Fetch " + miCurrFetchSec + " started by Thread " + Thread.CurrentThread.ManagedThreadId);
                    bSeekForward = getSeekDirection(mobjParentControl.mStartSec, iStartSec);

                    // The direction is taken from the previous mStartSec before it is overwritten
                    // here, so these two lines must stay in this order.
                    mobjParentControl.mStartSec = iStartSec;  // Set the mStartSec variable of the decoder before starting decoding                                                          
                }

                bool isDecodingComplete = false;

                lock (mobjParentControl.mODecodeSync)
                {
                    if (!mobjParentControl.mIsDecoderStopped)
                    {
                        isDecodingComplete = mobjParentControl.veMpeg4DecoderCtrl1.startDecoding(iStartSec, iStartingSec + BUFFERSIZE, bSeekForward);
                    }
                    else
                    {
                        CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, "WeldeTec", "containerFetchVideoThread", "Fetch for " + mobjParentControl.NvrIP + "-" + mobjParentControl.CamIndex + " second " + miCurrFetchSec + " in Thread " + Thread.CurrentThread.ManagedThreadId + " did not start because decoder STOPPED");
                    }
                }


                if (isDecodingComplete)

                {
                    // The rate is rounded to whole frames per second. Values of 0 or above
                    // MAX_FRAME_RATE skip filling, yet the fetch is still reported complete, so
                    // the container is read with whatever it already holds.
                    fps = Convert.ToInt32(Math.Round(mobjParentControl.veMpeg4DecoderCtrl1.FileFrameRate));
                    if ((fps > 0) && (fps <= MAX_FRAME_RATE))
                    {
                        initSecondData(fps);
                        fillContainerFromDecoder(fps);
                    }
                    else
                    {
                        System.Diagnostics.Debug.WriteLine("File frame rate incorrect: " + fps);
                    }

                    CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, "WeldeTec", "containerFetchVideoThread", "Fetch " + miCurrFetchSec + " completed by Thread " + Thread.CurrentThread.ManagedThreadId);
                    //Generate notification
                    bFetchComplete = true;
                    OnFinFetchingData(this, bFetchComplete);

                }
                else
                {
                    CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, "WeldeTec", "containerFetchVideoThread", "Decoding for " + mobjParentControl.NvrIP + "-" + mobjParentControl.CamIndex + " " + miCurrFetchSec + " in thread " + Thread.CurrentThread.ManagedThreadId + " failed");
                    // A failed decode still reports completion, so that readers blocked on this
                    // container wake up and mIsDecoding is released.
                    bFetchComplete = true;
                    OnFinFetchingData(this, bFetchComplete);
                }
            }
            catch (ThreadAbortException)
            {
                CommonLib.logDebugInfo(VEMpeg4DecoderCtrl.LOG_DEBUG_INFO, "WeldeTec", "containerFetchVideoThread", "Fetch " + miCurrFetchSec + " aborted Thread " + Thread.CurrentThread.ManagedThreadId);
                // An aborted thread never raises FinFetchingData, so the decoder claim is released
                // here instead.
                lock (mobjParentControl.mODecodeSync)
                {
                    //Reset the decoding mutex
                    mobjParentControl.mIsDecoding = false;
                    Monitor.PulseAll(mobjParentControl.mODecodeSync);
                }
            }
        }
        /// <summary>
        /// Each close is attempted even if an earlier one throws. Only the request abort has its
        /// own catch.
        /// </summary>
        internal void closeStreams(WebRequest webReq, HttpWebResponse webResp, Stream streamResp)
        {
            try
            {
                try
                {
                    if (webReq != null)
                    {
                        webReq.Abort();
                    }
                }
                catch (Exception e)
                {
                    logError("closeStreams: webReq:" + e.ToString());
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
            catch (Exception f)
            {
                logError("closeStreams:" + f.ToString());
            }
        }
        /// <summary>
        /// The log rolls over above about 2 MB, keeping one _old copy. Logging failures are
        /// swallowed so they never break playback.
        /// </summary>
        private void logError(string sError)
        {/* writes the error string in the log file */
            try
            {
                lock (this)
                {
                    if (Directory.Exists(Application.StartupPath + "/logs").Equals(false))
                    {
                        Directory.CreateDirectory(Application.StartupPath + "/logs");
                    }

                    FileInfo flLog = new FileInfo(Application.StartupPath + "/logs/StreamingPlaybackLog.log");
                    if (flLog.Exists.Equals(true) && flLog.Length > 2000000)
                    {//Start new log file if size of existing file grows beyong 2MB.
                        File.Copy(Application.StartupPath + "/logs/StreamingPlaybackLog.log", Application.StartupPath + "/logs/StreamingPlaybackLog_old.log", true);
                        File.Delete(Application.StartupPath + "/logs/StreamingPlaybackLog.log");
                    }
                    StreamWriter sw = new StreamWriter(Application.StartupPath + "/logs/StreamingPlaybackLog.log", true);
                    sw.WriteLine(DateTime.Now + "-" + sError);
                    sw.WriteLine("*****");
                    sw.Close();
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Each frame goes into the slot given by the whole seconds of its timestamp minus the
        /// fetch start. For example, start 20 and a timestamp of 23.4 give slot 3. Frames at or
        /// beyond BUFFERSIZE are dropped.
        /// </summary>
        private void fillContainerFromDecoder(int fps)
        {
            /* Convert the time stamps of decoded frames into index of second buffer
             */

            int ceiledTimeStamp = 0;
            int prevTimeStamp = 0;
            int prevFrmCounter = 0;


            double dblFetchMilliSec = miCurrFetchSec;

            VideoFrame vf;
            do
            {
                if (mAbortContainerFetch)
                {//Abort fetch called
                    mobjParentControl.veMpeg4DecoderCtrl1.AbortDecoder();
                    lock (mobjParentControl.veMpeg4DecoderCtrl1.mLocker)
                    {
                        while (!mobjParentControl.veMpeg4DecoderCtrl1.DecodingDone)
                        {
                            System.Threading.Monitor.Wait(mobjParentControl.veMpeg4DecoderCtrl1.mLocker);
                        }
                    }
                    break;
                }

                vf = mobjParentControl.veMpeg4DecoderCtrl1.getCurrentDecodedImg();

                if (vf != null)
                {
                    Bitmap bmp = vf.FrameBmp;
                    double timeStamp = vf.FrameTimeStamp;
                    if (bmp != null)
                    {
                        //Calculate the index from the frame time stamp.
                        ceiledTimeStamp = Convert.ToInt32(Math.Floor(timeStamp - dblFetchMilliSec));

                        if (ceiledTimeStamp < BUFFERSIZE)
                        {
                            // When the slot changes, the finished slot's NoOfFrames is set to the
                            // count actually received. The last slot keeps the fps value from
                            // initSecondData.
                            if ((ceiledTimeStamp - prevTimeStamp) >= 1)// Condition for updating fps.
                            {
                                //Number of images in this secondData is updated when a new index is encountered
                                ((secondData)(alBuffer[prevTimeStamp])).NoOfFrames = prevFrmCounter;
                                prevTimeStamp = ceiledTimeStamp;
                                prevFrmCounter = 0;
                            }

                            setContainerData(bmp, ref ceiledTimeStamp, ref prevFrmCounter);
                            prevFrmCounter++;
                        }
                    }                    
                }
            } while (!mobjParentControl.veMpeg4DecoderCtrl1.DecodingDone || (mobjParentControl.veMpeg4DecoderCtrl1.QueueSize != 0));
        }        
        /// <summary>
        /// Out-of-range slot or frame indices are logged and the frame is skipped, not thrown. A
        /// frame index of 30 or more falls outside the 30 preallocated entries.
        /// </summary>
        private void setContainerData(Bitmap frmBmp, ref int secondCtr, ref int frameCtr)
        {//sets the image byte data and Time stamp
            imageData objImgData = new imageData();
            objImgData.IMAGEBMP = frmBmp;
            try
            {
                secondData objData = (secondData)(alBuffer[secondCtr]);
                objData.SECDATAPRESENT = true;
                objData.AddImageData(frameCtr, objImgData);
                objData.TIME = mdtPbStartTime.AddSeconds(miCurrFetchSec + secondCtr);
            }
            catch (NullReferenceException excNullref)
            {
                logError("setSecondData(): " + excNullref.Message);
            }
            catch (ArgumentOutOfRangeException excArgoor)
            {
                logError("setSecondData(): secondCtr = " + secondCtr + " : " + excArgoor.Message);
            }
        }

        private bool getSeekDirection(int refSec, int currSec)
        {/* Provides the direction i.e. if it is seek ahead/reverse.
         * Used for removing video glitch after a sd/sr seek.
		*/
            bool RetVal = false;
            if (currSec >= refSec)
            {
                RetVal = true;
            }
            return RetVal;
        }

        /// <summary>
        /// This replaces the buffer with fresh slots sized to the file rate. The old bitmaps are
        /// not disposed here.
        /// </summary>
        private void initSecondData(int fps)
        {
            if (alBuffer != null)
            {
                alBuffer.Clear();
            }
            for (int i = 0; i < BUFFERSIZE; i++)
            {
                secondData objSecond = new secondData();
                objSecond.NoOfFrames = fps;
                alBuffer.Add(objSecond);
            }
        }



    }
}
