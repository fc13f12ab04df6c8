/*
 * Tests VxPlayList using Clip, a VxPlayListItem subclass that writes each play, pause and stop
 * into a shared list, so the order of calls the playlist makes can be asserted. Tracks are added
 * at the end or at a position. A start time is read from a date and time in the file name and left
 * at its default when there is none. The tests also cover next and previous navigation, Seek,
 * search by time, and removal that keeps the current track.
 */
using System;
using System.Collections.Generic;
using Mivibex.VxPlayListLib;
using Xunit;

namespace CSharp.Tests
{
    public class MivibexVxPlayListLibTests
    {
        /// <summary>An item as a player part writes one: it records what the playlist asks of it.</summary>
        private class Clip : VxPlayListItem
        {
            public readonly List<string> Calls;
            public Clip(string name, List<string> calls) { SetParams(name, "file:///" + name, ""); Calls = calls; }
            public override void Play() { Calls.Add("play " + GetPlaylistItemName()); }
            public override void Pause() { Calls.Add("pause " + GetPlaylistItemName()); }
            public override void StopPlayback() { Calls.Add("stop " + GetPlaylistItemName()); }
        }

        [Fact]
        public void PlayListIsBuiltNavigatedAndControlled()
        {
            var calls = new List<string>();
            var list = new VxPlayList();
            var a = new Clip(@"C:\rec\cam1-2024-03-05-10_00_00.acc", calls);
            var c = new Clip(@"C:\rec\cam1-2024-03-05-10_20_00.acc", calls);
            var b = new Clip(@"C:\rec\cam1-2024-03-05-10_10_00.acc", calls);
            list.AddTrack(a);
            list.AddTrack(c);
            // Inserting b at position 1 gives the order a, b, c, which matches their times of
            // 10:00, 10:10 and 10:20.
            list.AddTrackAt(b, 1);
            Assert.Equal(new DateTime(2024, 3, 5, 10, 10, 0), b.TrackStartTime);
            Assert.Equal(3, list.GetNumTracks());

            // Players start a new list with PlayNextTrack while no track is current.
            Assert.Equal(-1, list.GetCurrentTrackPos());
            // With no current track, the first call plays a; a is then first, so it has no
            // previous track and b comes next.
            list.PlayNextTrack();
            Assert.Null(list.GetPreviousTrack());
            Assert.Same(b, list.GetNextTrack());
            list.PlayNextTrack();
            list.PauseCurrentTrack();
            // Seeking with play set stops the current b and plays c.
            list.Seek(2, true);
            // c is the last track, so this call adds nothing to the log, and the previous-track
            // call then plays b again.
            list.PlayNextTrack();
            list.PlayPreviousTrack();
            Assert.Equal(new[] { "play " + a.GetPlaylistItemName(), "play " + b.GetPlaylistItemName(), "pause " + b.GetPlaylistItemName(),
                "stop " + b.GetPlaylistItemName(), "play " + c.GetPlaylistItemName(), "play " + b.GetPlaylistItemName() }, calls);
            Assert.True(list.IsCurrentTrack(b));

            int pos = 0;
            // 10:15 falls after b's 10:10 start and before c's 10:20 start, so b is found at
            // position 1.
            Assert.Same(b, list.SearchForTrackWithinTime(new DateTime(2024, 3, 5, 10, 15, 0), ref pos));
            Assert.Equal(1, pos);
            // A time before the first track finds nothing and sets pos to -2.
            Assert.Null(list.SearchForTrackWithinTime(new DateTime(2024, 3, 5, 9, 0, 0), ref pos));
            Assert.Equal(-2, pos);

            // b was current at position 1; after it is removed, position 0 is current, and a
            // second removal of b returns false.
            Assert.True(list.RemoveTrack(b));
            Assert.Equal(0, list.GetCurrentTrackPos());
            Assert.False(list.RemoveTrack(b));
        }

        [Fact]
        public void TheCurrentTrackStaysWhenTracksBeforeItAreAddedOrRemoved()
        {
            var calls = new List<string>();
            var list = new VxPlayList();
            Clip a = new Clip("a.acc", calls), b = new Clip("b.acc", calls), c = new Clip("c.acc", calls);
            list.AddTrack(a);
            list.AddTrack(b);
            // Seek with false sets b as current without playing it.
            list.Seek(1, false);
            // Inserting before the current track shifts the current position, so b stays current;
            // the removals below do the same in reverse.
            list.AddTrackAt(c, 0);
            Assert.Same(b, list.GetCurrentTrack());
            list.RemoveTrack(c);
            Assert.Same(b, list.GetCurrentTrack());
            list.RemoveTrackAt(0);
            Assert.Same(b, list.GetCurrentTrack());
        }

        [Fact]
        public void SeekPlaysATrackOfANewList()
        {
            var calls = new List<string>();
            var list = new VxPlayList();
            list.AddTrack(new Clip("a.acc", calls));
            // Seek with play set plays the track even though no track was current before.
            list.Seek(0, true);
            Assert.Equal(new[] { "play a.acc" }, calls);
        }

        [Fact]
        public void NameWithoutTimeLeavesTheStartTime()
        {
            var list = new VxPlayList();
            var clip = new Clip("clip.acc", new List<string>());
            list.AddTrack(clip);
            // Without a time in the name, TrackStartTime keeps its default value.
            Assert.Equal(default(DateTime), clip.TrackStartTime);
        }
    }
}
