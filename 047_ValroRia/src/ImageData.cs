/*
 * Bundles an image's raw bytes with a time, a sequence string and a copy count, each behind an
 * unchecked get/set property.
 */
using System;

namespace ValroRia
{
    public class imageData
    {
        private byte[] imgData;
        private DateTime dtTime;
        private string strSequence;
        private int iCopies;
        /// <summary>
        /// Stores and returns the array reference itself, so changes made through either side show
        /// in both.
        /// </summary>
        public byte[] IMAGEBYTES
        {
            get { return imgData; }
            set { imgData = value; }
        }

        public DateTime TIME
        {
            get { return dtTime; }
            set { dtTime = value; }
        }

        public string SEQUENCE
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
}
