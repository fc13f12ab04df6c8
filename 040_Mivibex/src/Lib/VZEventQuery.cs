/*
 * Carries the parameters of an event search as one serializable object: recorder address, time
 * window, camera indexes, event categories and sort order. The constructor fixes all of these, and
 * read-only properties expose them. Only the motion bit mask can be set afterward, and it is null
 * until assigned.
 */
using System;
using System.Collections.Generic;

namespace Mivibex.Lib
{
    public enum EventCategory { VZMD = 0 }

    [Serializable]
    public class VZEventQuery
    {
        private DateTime mStartDateTime;
        private DateTime mEndDateTime;
        private string mNvrIP;
        private List<int> mCamIndexList;
        private List<EventCategory> mEventCategoryList;
        /// <summary>
        /// The constructor does not set this, so it stays null unless MotionBitMask is assigned.
        /// </summary>
        private int[] miArrMotionBitMask;
        private bool mbSortAsc = false;

        public VZEventQuery(string ipNvrIP, DateTime ipStartDateTime, DateTime ipEndDateTime, List<int> ipCamIndexList, List<EventCategory> ipEventCategoryList, bool ipbSortAsc)
        {
            mNvrIP = ipNvrIP;
            mStartDateTime = ipStartDateTime;
            mEndDateTime = ipEndDateTime;
            // The caller's list instances are stored, not copied, so later changes to them show
            // through camIndexList and eventCategoryList.
            mCamIndexList = ipCamIndexList;
            mEventCategoryList = ipEventCategoryList;
            mbSortAsc = ipbSortAsc;
        }

        public string NvrIP
        {
            get { return mNvrIP; }
        }

        public DateTime startDateTime
        {
            get { return mStartDateTime; }
        }

        public DateTime endDateTime
        {
            get { return mEndDateTime; }
        }

        public List<int> camIndexList
        {
            get { return mCamIndexList; }
        }

        public List<EventCategory> eventCategoryList
        {
            get { return mEventCategoryList; }
        }

        public bool sortAsc
        {
            get { return mbSortAsc; }
        }

        public int[] MotionBitMask
        {
            get { return miArrMotionBitMask; }
            set { miArrMotionBitMask = value; }
        }
    }
}
