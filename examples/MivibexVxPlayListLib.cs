/*
 * Builds a VxPlayList of Clip items, each of which prints its play, pause and stop. If the last
 * argument parses as a time it becomes the search target; otherwise a fixed time is used. Three
 * built-in file names are used when no file is given. The list is played track by track to the
 * end, paused, stepped back one track, and then searched for the clip holding the target time.
 */
using System;
using System.Linq;
using Mivibex.VxPlayListLib;

namespace Examples
{
    /// <summary>Examples.exe MivibexVxPlayListLib [file ...] [yyyy-mm-ddThh:mm:ss]: a playlist of recorded clips
    /// named *-yyyy-mm-dd-hh_mm_ss.ext, played through, stepped back, and searched for a time.</summary>
    public static class MivibexVxPlayListLib
    {
        /// <summary>
        /// Clip prints each playback action instead of playing media, so the list's moves show on
        /// the console.
        /// </summary>
        private class Clip : VxPlayListItem
        {
            public override void Play() { Console.WriteLine("play  " + GetPlaylistItemName() + " (from " + TrackStartTime + ")"); }
            public override void Pause() { Console.WriteLine("pause " + GetPlaylistItemName()); }
            public override void StopPlayback() { Console.WriteLine("stop  " + GetPlaylistItemName()); }
        }

        public static void Run(string[] args)
        {
            DateTime when;
            // A parsable last argument is left out of the clip count: with three arguments whose
            // last parses, clips is 2. A single time argument gives 0 clips, so the built-in files
            // are used with the parsed time.
            int clips = DateTime.TryParse(args.Length > 0 ? args[args.Length - 1] : "", out when) ? args.Length - 1 : args.Length;
            string[] files = clips > 0 ? args.Take(clips).ToArray()
                : new[] { @"C:\rec\cam1-2024-03-05-10_00_00.acc", @"C:\rec\cam1-2024-03-05-10_10_00.acc", @"C:\rec\cam1-2024-03-05-10_20_00.acc" };
            // clips equals args.Length only when no time was parsed, so only then is the fixed
            // time set.
            if (clips == args.Length) when = new DateTime(2024, 3, 5, 10, 15, 0);
            var list = new VxPlayList();
            foreach (string f in files)
            {
                var clip = new Clip();
                clip.SetParams(f, f, "");
                list.AddTrack(clip);
            }
            list.PlayNextTrack();  // as the players start a list: no track is current yet
            // Each pass stops the current track and starts the next, so every track is played once
            // until none follows.
            while (list.GetNextTrack() != null)
            {
                list.StopCurrentTrack();
                list.PlayNextTrack();
            }
            list.PauseCurrentTrack();
            list.PlayPreviousTrack();
            int pos = 0;
            // pos is returned through ref as the position of the found clip.
            VxPlayListItem found = list.SearchForTrackWithinTime(when, ref pos);
            Console.WriteLine(when + ": " + (found == null ? "in no clip" : "clip " + pos + " " + found.GetPlaylistItemName()));
        }
    }
}
