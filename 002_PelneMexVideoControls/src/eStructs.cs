using System;
using System.Collections;
using System.Drawing;

namespace PelneMex.VideoControls
{
    public class imageData
    {
        private byte[] imgData;		//data of image
        private Bitmap imgBmp;      //Bitmap Image
        private DateTime dtTime;	//time stamp of image
        private string strSequence;
        private int iCopies;

        //public properties
        public byte[] IMAGEBYTES
        {
            get { return imgData; }
            set { imgData = value; }
        }

        public Bitmap IMAGEBMP
        {
            get { return imgBmp; }
            set { imgBmp = value; }
        }
        public DateTime TIME
        {
            get { return dtTime; }
            set { dtTime = value; }
        }
        public String SEQUENCE
        {
            get { return strSequence; }
            set { strSequence = value; }
        }

        public int COPIES
        {
            get { return iCopies; }
            set { iCopies = value; }
        }


    }


    /// <summary>
    /// One second of video. It holds 30 fixed frame slots, matching MAX_FRAME_RATE in
    /// containerData, and NoOfFrames tells how many are meant to be read.
    /// </summary>
    public class secondData
    {
        private DateTime dtTime;	//time stamp of second of data object 
        private ArrayList alSecond; //array of image data objects 
        private bool bSecDataPresent; //indicates if the array contains image data 

        //properties
        public DateTime TIME
        {
            get { return dtTime; }
            set { dtTime = value; }
        }

        public bool SECDATAPRESENT
        {
            get { return bSecDataPresent; }
            set { bSecDataPresent = value; }
        }

        private int iNoOfFrames = 1;	//Number of images with in the second. Usually this is 1 for low rate of images, 
        //else it's the rate.

        public int NoOfFrames
        {
            get { return iNoOfFrames; }
            set { iNoOfFrames = value; }
        }

        public secondData()
        {//constructor
            alSecond = new ArrayList(30);
            for (short i = 0; i < 30; i++)
            {
                imageData objImg = new imageData();
                alSecond.Add(objImg);
            }
        }

        public int ImgDataCount()
        {
            return alSecond.Count;
        }

        /// <summary>
        /// Only the bitmaps are freed. The slot objects stay, so the instance can still be read,
        /// but it returns null bitmaps.
        /// </summary>
        public void DisposeImageData()
        {
            for (short i = 0; i < 30; i++)
            {
                imageData objImg = (imageData)alSecond[i];
                if (objImg != null)
                {
                    if (objImg.IMAGEBMP != null)
                    {
                        objImg.IMAGEBMP.Dispose();
                        objImg.IMAGEBMP = null;
                    }
                }
            }

        }
        /// <summary>
        /// The position must be below 30, or ArrayList throws ArgumentOutOfRangeException.
        /// </summary>
        public void AddImageData(int position, imageData objImg)
        {//sets the image data
            alSecond[position] = objImg;
        }

        /// <summary>
        /// Returns null for positions beyond the 30 slots. A negative position still throws.
        /// </summary>
        public imageData getImageData(int piPosition)
        {//returns the image data
            if (piPosition < alSecond.Count)
            {
                return (imageData)(alSecond[piPosition]);
            }
            else
            {
                return null;
            }
        }

    }

}
