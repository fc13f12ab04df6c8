/*
 * Declares the playback and timing operations a playlist needs from each track it holds.
 */
using System;

namespace Mivibex.VxPlayListLib {
    public interface IVxPlayListItem {
        DateTime GetTrackStartTime();
        void Play();
        void Pause();
        bool IsPlaying();
        void StopPlayback();
        int GetTrackLength();
    }
}
