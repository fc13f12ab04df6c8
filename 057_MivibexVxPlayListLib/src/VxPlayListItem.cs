/*
 * Holds a track's name, URL, info text and start and end times, and supplies do-nothing playback
 * methods that subclasses override to play real media. The playlist reads the name to derive
 * TrackStartTime and listens to OnFinishedPlaying to learn when the item is done.
 */
using System;

namespace Mivibex.VxPlayListLib {
    public class VxPlayListItem : IVxPlayListItem {
        private string mItemName;
        private string mItemURL;
        private string mItemInfo;
        private DateTime StartTime;
        private DateTime EndTime;
        public delegate void FinishedPlayingHandler(VxPlayListItem itm);
        public event FinishedPlayingHandler OnFinishedPlaying;
        public VxPlayListItem() {
        }
        /// <summary>
        /// The name is what VxPlayList parses for the start time, and it does so only when the item
        /// is added, so set it before adding the item.
        /// </summary>
        public void SetParams(string itmName, string itmUrl, string itmInfo) {
            mItemName = itmName;
            mItemURL = itmUrl;
            mItemInfo = itmInfo;
        }
        #region IVxPlayListItem Members

        public DateTime TrackStartTime {
            get {
                return StartTime;
            }
            set {
                StartTime = value;
            }
        }
        public DateTime TrackEndTime {
            get {
                return EndTime;
            }
            set {
                EndTime = value;
            }
        }
        public virtual void Play() {
        }

        public virtual void Pause() {
        }

        public virtual void StopPlayback() {
        }

        public virtual bool IsPlaying() {
            return false;
        }

        /// <summary>
        /// -1 marks an unknown length; VxPlayList passes it through unchanged.
        /// </summary>
        public virtual int GetTrackLength() {
            return -1;
        }
        
        public string GetPlaylistItemName() {
            return this.mItemName;
        }
        public string GetPlaylistItemURL() {
            return this.mItemURL;
        }
        public string GetPlaylistItemInfo() {
            return this.mItemInfo;
        }
        public DateTime GetTrackStartTime() {
            return TrackStartTime;
        }
        public bool IsTrackWithinTime(DateTime dtClipStartTime) {
            // Both bounds are inclusive; the playlist never sets EndTime, so it only changes
            // through TrackEndTime.
            if ((DateTime.Compare(TrackStartTime, dtClipStartTime) <= 0) && (DateTime.Compare(dtClipStartTime, TrackEndTime) <= 0)) {
                return true;
            } else {
                return false;
            }
        }

        #endregion
    }
}
