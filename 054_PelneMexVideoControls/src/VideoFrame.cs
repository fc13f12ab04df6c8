/*
 * Holds one video frame as a mutable record of its number, bitmap, timestamp and picture-type
 * label, with the type label normalised from a numeric code when set.
 */
using System.Drawing;

namespace PelneMex.VideoControls
{
    public class VideoFrame
    {
        private long _frameNum;
        private Bitmap _frameBmp;
        private string _pictType;
        private double _frameTimeStamp;

        /// <summary>
        /// Only the number and bitmap are set here, so FrameTimeStamp stays 0 and PictType stays
        /// null until their setters are called.
        /// </summary>
        public VideoFrame(long num, Bitmap bmp)
        {
            _frameNum = num;
            _frameBmp = bmp;
        }

        public long FrameNum
        {
            get
            {
                return _frameNum;
            }
            set
            {
                _frameNum = value;
            }
        }

        public double FrameTimeStamp
        {
            get
            {
                return _frameTimeStamp;
            }
            set
            {
                _frameTimeStamp = value;
            }
        }

        public Bitmap FrameBmp
        {
            get
            {
                return _frameBmp;
            }
            set
            {
                _frameBmp = value;
            }
        }

        public string PictType
        {
            get
            {
                return _pictType;

            }
            set
            {
                // The setter stores a translated label rather than the input: "2" becomes "P", and
                // anything else, including null or "I" itself, becomes "Unknown", so reading
                // PictType and assigning it back does not round-trip.
                switch (value)
                {
                    case "1":
                        _pictType = "I";
                        break;
                    case "2":
                        _pictType = "P";
                        break;
                    case "3":
                        _pictType = "B";
                        break;

                    default:
                        _pictType = "Unknown";
                        break;
                }
            }
        }

    }
}
