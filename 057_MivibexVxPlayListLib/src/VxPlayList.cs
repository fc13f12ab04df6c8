/*
 * Keeps an ordered list of tracks plus a cursor index for the current one, and drives playback by
 * calling Play, Pause and StopPlayback on whichever item that cursor points to. Tracks added
 * through AddTrack or AddTrackAt get a start time parsed from their name. Each finished item is
 * raised again as OnFinishedPlayingTrack and, if it sits at the cursor, also as
 * OnFinishedPlayingCurrentTrack. Insertions and removals adjust the cursor so it keeps pointing at
 * the same track where possible. Start times also let SearchForTrackWithinTime find the track
 * whose span covers a given moment.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace Mivibex.VxPlayListLib {
    public class VxPlayList : List<IVxPlayListItem> {
        /// <summary>
        /// Index of the current track; -1 means none is selected, as after construction or
        /// ClearPlayList. The playback methods index the list with it directly, so it must be a
        /// valid index before they are called.
        /// </summary>
        private int mCurrentTrackPos;
        public delegate void FinishedPlayingCurrentTrackHandler(IVxPlayListItem itm);
        public delegate void FinishedPlayingTrackHandler(IVxPlayListItem itm);
        public event FinishedPlayingCurrentTrackHandler OnFinishedPlayingCurrentTrack;
        public event FinishedPlayingTrackHandler OnFinishedPlayingTrack;
        public VxPlayList() {
            mCurrentTrackPos = -1;
            if (Count > 0) ClearPlayList();
        }
        /// <summary>
        /// Only this method and AddTrackAt parse a start time and subscribe to the item's finish
        /// event; items added through inherited List methods get neither.
        /// </summary>
        public void AddTrack(VxPlayListItem itm) {
            AddTrackStartTimeToTrack(ref itm);
            base.Add(itm);
            itm.OnFinishedPlaying += new VxPlayListItem.FinishedPlayingHandler(HandleFinishedPlayingTrack);
        }
        /// <summary>
        /// Leaves TrackStartTime unchanged when the name is null or does not parse.
        /// </summary>
        private void AddTrackStartTimeToTrack(ref VxPlayListItem itm) {
            try {
                if (null != itm.GetPlaylistItemName()) {
                    DateTime? dtNull = parseFileNameGetStartTime(itm.GetPlaylistItemName());
                    if (null != dtNull)
                        itm.TrackStartTime = (DateTime)dtNull;
                }
            } catch (NullReferenceException e) {
                Debug.WriteLine("Error parsing filename" + e.ToString());
            }
        }
        /// <summary>
        /// Takes the last backslash-separated segment of the name and expects the form
        /// prefix-year-month-day-hour_minute_second.extension. The dash parts at indices 1 to 3
        /// give the date, the fourth dash part is split on underscores for the time, and the
        /// seconds are read up to the first dot. Any missing part, non-numeric field or
        /// out-of-range value lands in a catch block and returns null.
        /// </summary>
        private DateTime? parseFileNameGetStartTime(string sfileNameStr) {
            try {
                string[] splitStr,splitFileNameStr,splitChkSort;
                String secStr, minStr, hourStr, dayStr, monthStr, yearStr;
                string sTmpStr = sfileNameStr;
                splitFileNameStr = sTmpStr.Split('\\');
                sTmpStr = splitFileNameStr[splitFileNameStr.Length - 1];
                splitStr = sTmpStr.Split('-');
                yearStr = splitStr[1];
                monthStr = splitStr[2];
                dayStr = splitStr[3];
                sTmpStr = splitStr[4];
                splitChkSort = sTmpStr.Split('_');
                hourStr = splitChkSort[0];
                minStr = splitChkSort[1];
                sTmpStr = splitChkSort[2];
                secStr = sTmpStr.Split('.').GetValue(0).ToString();
                return new DateTime(Int32.Parse(yearStr), Int32.Parse(monthStr), Int32.Parse(dayStr),
                    Int32.Parse(hourStr), Int32.Parse(minStr), Int32.Parse(secStr));
            } catch (FormatException e) {
                Debug.WriteLine("Error parsing filename" + e.ToString());
                return null;
            }catch (Exception e) {
                Debug.WriteLine("Error parsing filename" + e.ToString());
                return null;
            }
        }
        public void AddTrackAt(VxPlayListItem itm, int position) {
            AddTrackStartTimeToTrack(ref itm);
            base.Insert(position, itm);
            itm.OnFinishedPlaying += new VxPlayListItem.FinishedPlayingHandler(HandleFinishedPlayingTrack);
            // Inserting at or before the cursor shifts the current track one place right, so the
            // cursor follows it: with the cursor at 2, inserting at 1 or 2 moves it to 3, while
            // inserting at 3 leaves it at 2.
            if (position <= mCurrentTrackPos) {
                mCurrentTrackPos++;
            }
        }
        /// <summary>
        /// Handler attached to each item added through this class; the all-tracks event fires
        /// first, then the current-track event only if the item sits at the cursor at the moment it
        /// finishes.
        /// </summary>
        private void HandleFinishedPlayingTrack(VxPlayListItem itm) {
            if (OnFinishedPlayingTrack != null) OnFinishedPlayingTrack(itm);
            if (IsCurrentTrack(itm)) {
                if (OnFinishedPlayingCurrentTrack != null) OnFinishedPlayingCurrentTrack(itm);
            }
        }
        public bool IsCurrentTrack(IVxPlayListItem itm) {
            // IndexOf returns the first match, so when the same item is stored twice only its
            // first position can count as current.
            if (Contains(itm)) {
                int Idx = IndexOf(itm);
                return (Idx == mCurrentTrackPos) ? true : false;
            }
            else return false;
        }
        public bool RemoveTrack(IVxPlayListItem itm) {
            if (Contains(itm)) {
                int itmPos = IndexOf(itm);
                // Removing the current track moves the cursor to the first track; removing an
                // earlier one pulls it back by one, e.g. cursor 3 and removing index 1 gives 2.
                if (itmPos == mCurrentTrackPos) {
                    mCurrentTrackPos = 0;
                } else if (itmPos < mCurrentTrackPos) {
                    mCurrentTrackPos--;
                }
                base.Remove(itm);
                return true;
            }
            else return false;
        }
        public void RemoveTrackAt(int position) {
            // Positions outside 0 to Count-1 are ignored without error; the cursor is adjusted the
            // same way as in RemoveTrack.
            if ((position >= 0) && (position <= Count-1)) {
                this.RemoveAt(position);
                if (position == mCurrentTrackPos) {
                    mCurrentTrackPos = 0;
                } else if (position < mCurrentTrackPos) {
                    mCurrentTrackPos--;
                }
            }
        }
        public IVxPlayListItem GetCurrentTrack() {
            return this[mCurrentTrackPos];
        }
        public int GetCurrentTrackPos() {
            return mCurrentTrackPos;
        }
        public IVxPlayListItem GetPreviousTrack() {
            int prevPos = GetPreviousTrackPos();
            if (prevPos != -1) {
                return this[prevPos];
            }
            return null;
        }
        public int GetPreviousTrackPos() {
            // Returns -1 when the cursor is on the first track.
            return ((mCurrentTrackPos == 0) ? -1 : (mCurrentTrackPos - 1));
        }
        /// <summary>
        /// When playing, the old track is stopped before the cursor moves so it is not left playing
        /// alongside the new one; position is not range-checked, so it must be a valid index.
        /// </summary>
        public void Seek(int position, bool bPlay) {
            if (bPlay) {
                if (mCurrentTrackPos != -1) StopCurrentTrack();
                mCurrentTrackPos = position;
                PlayCurrentTrack();
            } else mCurrentTrackPos = position;
        }
        public IVxPlayListItem GetNextTrack() {
            int nextPos = GetNextTrackPos();
            if (nextPos != -1) {
                return this[nextPos];
            }
            return null;
        }
        public int GetNextTrackPos() {
            // Returns -1 once the cursor is on the last index; with no track selected (cursor -1)
            // and a non-empty list it gives 0.
            return ((mCurrentTrackPos >= Count - 1) ? -1 : (mCurrentTrackPos + 1));
        }
        public void ClearPlayList() {
            Clear();
            mCurrentTrackPos = -1;
        }
        public int GetNumTracks() {
            return Count;
        }
        public Array GetAllTracks() {
            return ToArray();
        }
        public int GetTrackPosition(VxPlayListItem itm) {
            if (Contains(itm)) {
                int nItmPos = IndexOf(itm);
                return nItmPos;
            }
            return -1;
        }
        public void PlayNextTrack() {
            // Does nothing when the cursor is already on the last index; from -1 it starts at the
            // first track.
            if (mCurrentTrackPos != Count-1) {
                mCurrentTrackPos++;
                PlayCurrentTrack();
            }
        }
        public void PlayPreviousTrack() {
            // Does nothing when the cursor is on the first track.
            if (mCurrentTrackPos != 0) {
                mCurrentTrackPos--;
                PlayCurrentTrack();
            }
        }
        public void PlayCurrentTrack() {
            // The null check only skips a null entry stored in the list.
            IVxPlayListItem curTrackItm = GetCurrentTrack();
            if (curTrackItm != null) curTrackItm.Play();
        }
        public void PauseCurrentTrack() {
            IVxPlayListItem curTrackItm = GetCurrentTrack();
            if (curTrackItm != null) curTrackItm.Pause();
        }
        public void StopCurrentTrack() {
            IVxPlayListItem curTrackItm = GetCurrentTrack();
            if (curTrackItm != null) curTrackItm.StopPlayback();
        }
        public int GetCurrentTrackLength() {
            IVxPlayListItem curTrackItm = GetCurrentTrack();
            // -1 stands for a null entry or an unknown length, matching the VxPlayListItem
            // default.
            if (curTrackItm != null) return curTrackItm.GetTrackLength();
            else return -1;
        }
        /// <summary>
        /// Treats each track as lasting until the next one starts. It returns the first track i
        /// with start(i) &lt;= time &lt;= start(i+1) and writes i into itmPos, so a time equal to
        /// the next start matches the earlier track. The last track has no successor and is never
        /// returned. When nothing matches, or there are fewer than two tracks, itmPos is set to -2
        /// and null is returned.
        /// </summary>
        public VxPlayListItem SearchForTrackWithinTime(DateTime dtSearchTime, ref int itmPos) {
            int nItmPos = 0;
            while (nItmPos < Count-1) {
                if ((DateTime.Compare(this[nItmPos].GetTrackStartTime(), dtSearchTime) <= 0) && 
                    (DateTime.Compare(dtSearchTime, this[nItmPos+1].GetTrackStartTime()) <= 0)) {
                    itmPos = nItmPos;
                    return (VxPlayListItem)this[nItmPos];                    
                }
                nItmPos++;
            }
            itmPos = -2;
            return null;
        }
    }
}
