using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NvrStandIn;
using openCamCtrl;
using PelneMex;
using PelneMex.VideoControls;
using Xunit;

namespace CSharp.Tests
{
    public class SyncPlaybackTests
    {
        private static void Pump(int ms)
        {
            // Application.DoEvents handles queued window messages, and the 10 ms sleep keeps the
            // loop from spinning at full speed.
            var end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(10); }
        }

        private static void WaitFor(Func<bool> condition, int ms = 20000)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            while (!condition() && DateTime.Now < end) Pump(20);
            Assert.True(condition());
        }

        private static T Field<T>(SyncPlayback sp, string name)
        {
            // GetField returns null for an unknown name, so a mistyped field name shows up as an
            // exception from the GetValue call.
            return (T)typeof(SyncPlayback).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(sp);
        }

        /// <summary>The tiles, in slot order, as the control placed them.</summary>
        private static openCameraCtrl[] Tiles(SyncPlayback sp)
        {
            // Tag holds the slot number as an int; the cast throws if any tile carries a different
            // Tag.
            return sp.Controls.OfType<openCameraCtrl>().OrderBy(t => (int)t.Tag).ToArray();
        }

        private static SyncPlayback Show(Form form)
        {
            CommonLib.Encrypted(false);
            var sp = new SyncPlayback { Size = new Size(800, 600) };
            // The form's client area is set to the control's size so the whole 800x600 control is
            // inside it.
            form.ClientSize = sp.Size;
            form.Controls.Add(sp);
            form.Show();
            return sp;
        }

        private static void Load(SyncPlayback sp, NvrServer nvr, short slot, int cam, bool sync)
        {
            // Only the slot, camera index and sync flag vary between calls; the camera name is
            // taken from the server's camera list.
            sp.init(slot, nvr.Address, cam, nvr.Cameras[cam].Name, "", "NVR", nvr.User, nvr.Password, sync, false, false, 0,
                CommonLib.VideoCodec.MJPEG, "");
        }

        /// <summary>Picks a start on the control's own bar (sync or per-camera) and presses its Search, as the user does.</summary>
        private static void Search(SyncPlayback sp, bool sync, DateTime start)
        {
            // The sync bar's controls have "Sync" in their names and the per-camera bar's controls
            // do not, so one prefix builds either name, for example cmbSyncHour or cmbHour.
            string bar = sync ? "Sync" : "";
            Field<DateTimePicker>(sp, sync ? "dtSyncStartDate" : "dtTimePickStartDate").Value = start.Date;
            // The combo indexes are set to the hour, minute and second values themselves, so the
            // items must run from 0 upward.
            Field<ComboBox>(sp, "cmb" + bar + "Hour").SelectedIndex = start.Hour;
            Field<ComboBox>(sp, "cmb" + bar + "Min").SelectedIndex = start.Minute;
            Field<ComboBox>(sp, "cmb" + bar + "Sec").SelectedIndex = start.Second;
            Field<Button>(sp, sync ? "btnSyncSearch" : "btnSearch").PerformClick();
        }

        /// <summary>The NVR's minute that began the given seconds ago.</summary>
        private static DateTime Ago(NvrServer nvr, int seconds)
        {
            DateTime t = nvr.Now.AddSeconds(-seconds);
            // Subtracting the ticks past the whole minute rounds down. For example, 10:07:45 minus
            // 120 s is 10:05:45, which is returned as 10:05:00.
            return t.AddTicks(-(t.Ticks % TimeSpan.TicksPerMinute));
        }

        /// <summary>Nine cameras played one by one (not synchronised): every tile plays from the chosen start.</summary>
        [Fact]
        public void NineCamerasPlayEachOnItsOwn()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var sp = Show(form);
                sp.createLayout(9, false);
                for (short slot = 0; slot < 9; slot++)
                    Load(sp, nvr, slot, slot % 2 * 2, false);
                // With APPLY_ALL set, the test expects the single per-camera Search to start all
                // nine tiles.
                sp.APPLY_ALL = true;
                DateTime start = Ago(nvr, 120);
                Search(sp, false, start);
                var tiles = Tiles(sp);
                WaitFor(() => tiles.All(t => t.getCurrPlaybackTime() > start));
                // Every tile must still be within the first minute after the start, so no tile has
                // jumped ahead.
                Assert.All(tiles, t => Assert.True(t.getCurrPlaybackTime() < start.AddSeconds(60)));
                sp.stopPlayback();
            }
        }

        /// <summary>Four cameras synchronised: each tile shows its next second only after all have shown the current
        /// one, so a tile held on its second holds the others.</summary>
        [Fact]
        public void SynchronisedTilesWaitForEachOtherEverySecond()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var sp = Show(form);
                sp.createLayout(4, true);
                for (short slot = 0; slot < 4; slot++)
                    Load(sp, nvr, slot, slot % 2 * 2, true);
                DateTime start = Ago(nvr, 120);
                Search(sp, true, start);
                var tiles = Tiles(sp);
                WaitFor(() => tiles.All(t => t.getCurrPlaybackTime() > start.AddSeconds(2)));

                // Only tile 0 is paused, yet the others must stop too. After 1.5 s to settle, tile
                // 0's time is the held point, and 2 s later no tile may be more than one second
                // past it.
                tiles[0].issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal);
                Pump(1500);
                DateTime held = tiles[0].getCurrPlaybackTime();
                Pump(2000);
                Assert.All(tiles, t => Assert.True(t.getCurrPlaybackTime() <= held.AddSeconds(1), t.getCurrPlaybackTime() + " past " + held));
                tiles[0].issuePlaybackCommand(CommonLib.PlaybackCmd.Play, CommonLib.PlaybackSpeed.SpeedNormal);
                // Resuming tile 0 must let every tile move on, past two seconds beyond the held
                // point.
                WaitFor(() => tiles.All(t => t.getCurrPlaybackTime() > held.AddSeconds(2)));
                sp.stopPlayback();
            }
        }

        /// <summary>A second Search while the synchronised tiles play starts them again, and they go on together.</summary>
        [Fact]
        public void ASecondSyncSearchWhilePlayingPlaysOn()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var sp = Show(form);
                sp.createLayout(2, true);
                for (short slot = 0; slot < 2; slot++)
                    Load(sp, nvr, slot, slot * 2, true);
                DateTime start = Ago(nvr, 180);
                Search(sp, true, start);
                var tiles = Tiles(sp);
                WaitFor(() => tiles.All(t => t.getCurrPlaybackTime() > start.AddSeconds(1)));
                // The second Search, one minute later in recorded time, must restart both tiles.
                // Reaching start + 1 min + 4 s shows they jumped there and kept playing together.
                Search(sp, true, start.AddMinutes(1));
                WaitFor(() => tiles.All(t => t.getCurrPlaybackTime() > start.AddMinutes(1).AddSeconds(4)));
                sp.stopPlayback();
            }
        }

        [Fact]
        public void LayoutsPlaceOneTileASlotSideBySide()
        {
            using (var form = new Form())
            {
                var sp = Show(form);
                foreach (short n in new short[] { 1, 2, 4, 9, 16 })
                {
                    sp.createLayout(n, false);
                    Pump(50);
                    // Only visible tiles are counted, so any tile that exists but is hidden does
                    // not affect the count or the overlap check.
                    var tiles = Tiles(sp).Where(t => t.Visible).ToArray();
                    Assert.Equal(n, (int)sp.TotalCameras);
                    Assert.Equal(n, tiles.Length);
                    // Each pair of tiles is checked once (j starts after i) to make sure no two
                    // tiles share any part of their rectangles.
                    for (int i = 0; i < tiles.Length; i++)
                        for (int j = i + 1; j < tiles.Length; j++)
                            Assert.False(tiles[i].Bounds.IntersectsWith(tiles[j].Bounds), "tiles " + i + " and " + j + " overlap");
                }
                // Sync mode lays out four at most: asked for nine, it keeps four, which Stop then stops.
                sp.createLayout(4, true);
                sp.TotalCameras = SyncPlayback.NoOfCam.Nine;
                sp.PlayMode = SyncPlayback.Mode.Stop;
                Assert.Equal(SyncPlayback.NoOfCam.Four, sp.TotalCameras);
                // A layout of 0 removes every tile from the control.
                sp.createLayout(0, false);
                Assert.Empty(Tiles(sp));
            }
        }
    }
}
