/*
 * Holds one stream's results as filled by ImgVerify.FillItem: type label, stream name, start and
 * end times and frame count, with no checks on any value.
 */
using System;

namespace com.ImgVerify
{
    public class IncVerifyItem
    {
        private String _type;
        private String _name;
        private DateTime _startDate;
        private DateTime _endDate;
        /// <summary>
        /// Kept as text because FillItem stores the count already converted with ToString.
        /// </summary>
        private String _frames; 

        #region Properties
        /// <summary>
        /// FillItem sets the configured type label plus a two-digit stream number; with default
        /// labels, video stream index 0 gives "Video 01".
        /// </summary>
        public String Type
        {
            set
            {
                _type = value;
            }
            get
            {
                return _type;
            }
        }

        public String Name
        {
            set
            {
                _name = value;
            }
            get
            {
                return _name;
            }
        }

        /// <summary>
        /// FillItem adds the position's hundredths of a second as milliseconds after parsing.
        /// </summary>
        public DateTime StartDate
        {
            set
            {
                _startDate = value;
            }
            get
            {
                return _startDate;
            }
        }

        public DateTime EndDate
        {
            set
            {
                _endDate = value;
            }
            get
            {
                return _endDate;
            }
        }

        public String Frames
        {
            set
            {
                _frames = value;
            }
            get
            {
                return _frames;
            }
        }

        #endregion
    }
}
