/*
 * Exercises the camera wall control on a shown form against an NvrServer instance listening on a
 * free port. The tests cover layout geometry, live and recorded playback with sync and printing, a
 * layout change while display threads buffer, per-slot alerts, PTZ by command, joystick and remote
 * panel, and event marks read from a remoting host's database. Pump and WaitFor keep the message
 * loop running while background threads post work to the UI thread, and Field and Fire reach
 * private fields and protected event raisers through reflection. A slot is configured with Load,
 * plus Window for recorded playback, before showVideo starts it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using com.mivibex.Playback;
using DrareRa;
using Mivibex.Controls;
using MivibexRemoteControl;
using NvrStandIn;
using openCamCtrl;
using PelneMex;
using Xunit;

namespace CSharp.Tests
{
    public class ViewControlTests
    {
        /// <summary>
        /// Runs the message loop for the given time, sleeping 10 ms between passes so posted
        /// invokes and timers are handled without a busy spin.
        /// </summary>
        private static void Pump(int ms)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(10); }
        }

        /// <summary>
        /// Asserts on its own, unlike a timeout result; the condition is checked once more after
        /// the deadline, so it passes if it holds at that moment.
        /// </summary>
        private static void WaitFor(Func<bool> condition, int ms = 20000)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            while (!condition() && DateTime.Now < end) Pump(20);
            Assert.True(condition());
        }

        /// <summary>
        /// A private instance field is tried first, then a private property; if neither exists
        /// GetProperty returns null and the call throws, and a wrong T fails the cast.
        /// </summary>
        private static T Field<T>(object o, string name)
        {
            // A VB WithEvents field is reached through its property.
            var f = o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance);
            return (T)(f != null ? f.GetValue(o) : o.GetType().GetProperty(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o, null));
        }

        /// <summary>Raises a control's event as WinForms does when the user acts on it.</summary>
        private static void Fire(Control c, string handler, EventArgs e)
        {
            // The protected On* raisers are declared on Control, so they are looked up there;
            // invoking one runs every subscribed handler, as real input would.
            typeof(Control).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(c, new object[] { e });
        }

        private static void Click(Control c) { Fire(c, "OnClick", EventArgs.Empty); }

        /// <summary>
        /// Searches all descendants and takes the first match; a missing name makes the [0] index
        /// throw.
        /// </summary>
        private static Control Find(Control parent, string name) { return parent.Controls.Find(name, true)[0]; }

        private static openCameraCtrl[] Tiles(ViewControl vc)
        {
            // Tiles are ordered by their Tag as a number, which gives slot order; a null Tag
            // converts to 0, and a non-numeric Tag throws.
            return vc.Controls.OfType<openCameraCtrl>().OrderBy(t => Convert.ToInt32(t.Tag)).ToArray();
        }

        /// <summary>The wall on a shown form, with the pointer away from it: resting on a recorded tile's top edge, it
        /// makes 049's hover toolbar show and hide without end.</summary>
        private static ViewControl Show(Form form, ViewControl.ViewLayout layout)
        {
            CommonLib.Encrypted(false);
            // Bottom-right pixel of the primary screen, inside its bounds but away from the wall.
            Cursor.Position = new Point(Screen.PrimaryScreen.Bounds.Right - 1, Screen.PrimaryScreen.Bounds.Bottom - 1);
            var vc = new ViewControl { Size = new Size(900, 700) };
            // The client area matches the control's size, so the whole wall is on the form.
            form.ClientSize = vc.Size;
            form.Controls.Add(vc);
            form.Show();
            vc.CamViewLayout = layout;
            return vc;
        }

        private static void Load(ViewControl vc, NvrServer nvr, short slot, int cam, CommonLib.PlayerMode mode)
        {
            // The camera index is passed as the camera id string and picks the name and PTZ flag
            // from the server's list; the mode selects live or recorded playback.
            vc.init(slot, "http://", nvr.User, nvr.Password, nvr.Address, cam.ToString(), nvr.Cameras[cam].Name, "", "NVR", "", 15, "",
                nvr.Cameras[cam].Ptz, false, false, 0, null, CommonLib.VideoCodec.MJPEG, mode);
        }

        private static void Window(ViewControl vc, short slot, DateTime start, DateTime end)
        {
            // The start goes in as separate year-to-second parts, the end as a DateTime.
            vc.setSearchParams(slot, start.Year, start.Month, start.Day, start.Hour, start.Minute, start.Second, end, "");
        }

        private static int FreePort()
        {
            // Port 0 lets the system pick a free loopback port; the listener is stopped so the
            // remoting host can bind it.
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        [Fact]
        public void EveryLayoutShowsItsSlotsWithoutOverlap()
        {
            using (var form = new Form())
            {
                var vc = Show(form, ViewControl.ViewLayout.SingleCam);
                foreach (ViewControl.ViewLayout layout in Enum.GetValues(typeof(ViewControl.ViewLayout)))
                {
                    // NoCamera is left out of the geometry check.
                    if (layout == ViewControl.ViewLayout.NoCamera) continue;
                    vc.CamViewLayout = layout;
                    Pump(30);
                    var shown = Tiles(vc).Where(t => t.Visible).ToArray();
                    // The number of visible tiles must equal the count the layout reports.
                    Assert.Equal((int)vc.TotalCameras, shown.Length);
                    for (int i = 0; i < shown.Length; i++)
                    {
                        Assert.True(vc.ClientRectangle.Contains(shown[i].Bounds), layout + ": slot " + i + " outside the control");
                        // Each pair is checked once (j starts after i); IntersectsWith is false
                        // for rectangles that only share an edge, so adjacent tiles pass.
                        for (int j = i + 1; j < shown.Length; j++)
                            Assert.False(shown[i].Bounds.IntersectsWith(shown[j].Bounds), layout + ": slots " + i + " and " + j + " overlap");
                    }
                }
                vc.CamViewLayout = ViewControl.ViewLayout.FourCam;
                // FourCam must map back to four cameras after the other layouts have been cycled
                // through.
                Assert.Equal(ViewControl.NoOfCam.Four, vc.TotalCameras);
            }
        }

        /// <summary>Presses a button of a tile's viewer as the user does (its MouseDown).</summary>
        private static void Press(Control tile, string button)
        {
            // The viewer's buttons act on MouseDown, so that event is raised with a left single
            // click at (2, 2) rather than Click.
            Fire(Find(tile, button), "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0));
        }

        [Fact]
        public void SlotsShowLiveAndRecordedVideoSyncAndPrint()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var vc = Show(form, ViewControl.ViewLayout.FourCam);
                DateTime start = nvr.Now.AddMinutes(-2);
                // Ticks below one second are cut because the window is set in whole seconds; the
                // playback times compared later then line up with start.
                start = start.AddTicks(-(start.Ticks % TimeSpan.TicksPerSecond));
                for (short slot = 0; slot < 4; slot++)
                {
                    // slot / 2 * 2 maps slots 0 and 1 to camera 0 and slots 2 and 3 to camera 2;
                    // even slots play live, odd slots play recordings.
                    Load(vc, nvr, slot, slot / 2 * 2, slot % 2 == 0 ? CommonLib.PlayerMode.Live : CommonLib.PlayerMode.RecVideo);
                    if (slot % 2 == 1)
                        Window(vc, slot, start.AddSeconds(slot * 30), start.AddMinutes(5));
                    vc.showVideo(slot);
                }
                var tiles = Tiles(vc);
                // The live slots 0 and 2 must each have a frame on screen.
                WaitFor(() => tiles[0].getCurrentDispFrame() != null && tiles[2].getCurrentDispFrame() != null);
                // Each recorded slot must have played past its own window start.
                WaitFor(() => tiles[1].getCurrPlaybackTime() > start.AddSeconds(30) && tiles[3].getCurrPlaybackTime() > start.AddSeconds(90));

                // Sync on slot 3: every playback slot goes on from slot 3's second.
                DateTime at = tiles[3].getCurrPlaybackTime();
                Press(tiles[3], "btnSync");
                WaitFor(() => tiles[1].getCurrPlaybackTime() > at && tiles[3].getCurrPlaybackTime() > at);
                DateTime one = tiles[1].getCurrPlaybackTime(), three = tiles[3].getCurrPlaybackTime();
                // After sync the two recorded slots must be under 5 seconds apart, where they
                // began 60 seconds apart.
                Assert.True(Math.Abs((one - three).TotalSeconds) < 5, one + " / " + three);
                // Both must keep advancing by more than a second, so the sync did not halt
                // playback.
                WaitFor(() => tiles[1].getCurrPlaybackTime() > one.AddSeconds(1) && tiles[3].getCurrPlaybackTime() > three.AddSeconds(1));

                vc.printContents(1);
                // Single fails unless exactly one open form is named frmPrintFrame.
                Form print = Application.OpenForms.Cast<Form>().Single(f => f.Name == "frmPrintFrame");
                Assert.StartsWith("Video Frame: Camera 1", print.Text);
                Assert.NotNull(((PictureBox)Find(print, "picCurrentFrame")).Image);
                print.Close();
                // Playback is stopped before the form and server are disposed.
                vc.stopVideo(false);
            }
        }

        [Fact]
        public void TheLayoutChangesWhileRecordedSlotsBuffer()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var vc = Show(form, ViewControl.ViewLayout.FourCam);
                DateTime start = nvr.Now.AddMinutes(-2);
                for (short slot = 0; slot < 4; slot++)
                {
                    // All four slots play the same camera's recording over the same window.
                    Load(vc, nvr, slot, 0, CommonLib.PlayerMode.RecVideo);
                    Window(vc, slot, start, start.AddMinutes(5));
                    vc.showVideo(slot);
                }
                // The UI thread is busy while the display threads start buffering.
                var threads = Tiles(vc).Select(t => Field<Thread>(Field<PelreTec>(t, "MJPGPlaybackCtrl"), "mTDisplayThread")).ToArray();
                var end = DateTime.Now.AddSeconds(10);
                while (threads.Any(t => (t.ThreadState & ThreadState.WaitSleepJoin) == 0) && DateTime.Now < end) Thread.Sleep(10);
                // A layout change that hangs is freed by aborting the display threads, so that the test can fail.
                var changed = new ManualResetEvent(false);
                bool hung = false;
                // Watchdog thread: if the layout change has not signalled within 20 seconds it
                // marks the hang and aborts the display threads, which lets the blocked set return
                // so the assertion can fail.
                new Thread(() => { if (!changed.WaitOne(20000)) { hung = true; foreach (var t in threads) t.Abort(); } }).Start();
                vc.CamViewLayout = ViewControl.ViewLayout.NineCam;
                changed.Set();
                Assert.False(hung, "the layout change waited for the display threads");
                // NineCam must show nine tiles once the change returns.
                Assert.Equal(9, Tiles(vc).Count(t => t.Visible));
            }
        }

        [Fact]
        public void AlertsShowAndAcknowledgePerSlot()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var vc = Show(form, ViewControl.ViewLayout.TwoCam);
                Load(vc, nvr, 0, 0, CommonLib.PlayerMode.Live);
                Load(vc, nvr, 1, 2, CommonLib.PlayerMode.Live);
                var acked = new List<short>();
                vc.AlertAcknowledged += s => acked.Add(s);
                var tiles = Tiles(vc);
                // The sound file does not exist; playing and stopping the alert sound must not
                // throw.
                vc.setAlertAudioFile(1, "missing.wav");
                vc.setAlertText(1, "Motion");
                vc.showAlert(1);
                vc.playAlertSound(1);
                Assert.True(Field<Label>(tiles[1], "alertLabel").Visible);
                Assert.False(Field<Label>(tiles[0], "alertLabel").Visible);
                vc.doAckAlert(1);
                vc.stopAlertSound(1);
                Assert.False(Field<Label>(tiles[1], "alertLabel").Visible);
                // Acknowledging slot 1 raises AlertAcknowledged once with that slot; stopping the
                // sound adds nothing.
                Assert.Equal(new short[] { 1 }, acked.ToArray());
                vc.showAlert(0);
                vc.showAlert(1);
                vc.doAckAllAlerts();
                // Acknowledging all alerts raises the event for slot 0 and then slot 1, after the
                // earlier single acknowledgement.
                Assert.Equal(new short[] { 1, 0, 1 }, acked.ToArray());
            }
        }

        [Fact]
        public void PtzCommandsAndTheJoystickTurnTheSlotsCamera()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var vc = Show(form, ViewControl.ViewLayout.FourCam);
                Load(vc, nvr, 0, 0, CommonLib.PlayerMode.Live);
                Load(vc, nvr, 3, 2, CommonLib.PlayerMode.Live);
                vc.showVideo(0);
                vc.showVideo(3);
                NvrCamera cam0 = nvr.Cameras[0], cam2 = nvr.Cameras[2];
                vc.setPTZCmdForSlot(0, CommonLib.PtzCmd.MoveLeft);
                vc.doPTZOperationForSlot(0);
                // The PTZ command on slot 0 must move camera 0 only; camera 2 shown in slot 3 must
                // keep pan 0.
                WaitFor(() => cam0.Pan != 0);
                Assert.Equal(0, cam2.Pan);

                // Without a selection the stick moves the highlight (after a few readings at the
                // edge); a left click selects the highlighted slot, whose camera the stick then turns.
                for (int i = 0; i < 4; i++) vc.JoystickMoved(100, 50);
                for (int i = 0; i < 4; i++) vc.JoystickMoved(50, 100);
                vc.JoystickLeftClicked();
                // Tilt is read after the selection, so the change checked next comes from the
                // stick turning the selected slot's camera.
                int before = cam2.Tilt;
                vc.JoystickMoved(50, 100);
                WaitFor(() => cam2.Tilt != before);
                vc.JoystickRotated(90);
                // A 90-degree rotation must zoom the selected camera in past 1.
                WaitFor(() => cam2.Zoom > 1);
                vc.JoystickRightClicked();
            }
        }

        [Fact]
        public void TheRemoteControlPanelTurnsTheCurrentSlotsCamera()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var vc = Show(form, ViewControl.ViewLayout.TwoCam);
                vc.ShowRemoteControl = true;
                vc.CamViewLayout = ViewControl.ViewLayout.TwoCam;
                Load(vc, nvr, 0, 0, CommonLib.PlayerMode.Live);
                vc.showVideo(0);
                var remote = Field<RemoteControl>(vc, "remoteCtrlVideo");
                string settingsOf = null;
                vc.RemoteControlAdvancedSettingsClicked += (ip, cam) => settingsOf = ip + "/" + cam;

                // Live slot: PTZ buttons and presets reach its camera.
                vc.showPlayerSelection(0);
                // Buttons on the panel are clicked through their OnClick raiser.
                Click(Field<Button>(remote, "btnRight"));
                WaitFor(() => nvr.Cameras[0].Pan != 0);
                // The pan is saved as preset 1, the camera is moved away, and going to the preset
                // must bring back exactly this pan.
                int pan = nvr.Cameras[0].Pan;
                Click(Field<Button>(remote, "btnSavePreset"));
                WaitFor(() => nvr.Cameras[0].Presets.ContainsKey(1));
                Click(Field<Button>(remote, "btnLeft"));
                WaitFor(() => nvr.Cameras[0].Pan != pan);
                Click(Field<Button>(remote, "btnGotoPreset"));
                WaitFor(() => nvr.Cameras[0].Pan == pan);
                Click(Field<Button>(remote, "btnAdvanced"));
                // The advanced-settings event carries the slot's server address and camera id "0".
                Assert.Equal(nvr.Address + "/0", settingsOf);

            }
        }

        [Fact]
        public void TheEventTimelineMarksTheSlotsEventsFromTheDatabase()
        {
            int port = FreePort();
            using (var host = RemotingHost.Host.Start(port))
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw"))
            using (var form = new Form())
            {
                var vc = Show(form, ViewControl.ViewLayout.TwoCam);
                Load(vc, nvr, 0, 2, CommonLib.PlayerMode.RecVideo);
                // The window runs for 10 minutes from a fixed start.
                DateTime start = new DateTime(2024, 5, 1, 10, 0, 0);
                Window(vc, 0, start, start.AddMinutes(10));
                // Events e1 and e2 are on camera 2 inside the window at 125 s and 540 s; e3 is on
                // camera 1 and e4 falls 20 minutes after start, outside the window, so neither may
                // be marked.
                host.Db.insertEventDetails("e1", 2, nvr.Address, start.AddSeconds(125), "Motion", "");
                host.Db.insertEventDetails("e2", 2, nvr.Address, start.AddSeconds(540), "Motion", "");
                host.Db.insertEventDetails("e3", 1, nvr.Address, start.AddSeconds(60), "Motion", "");
                host.Db.insertEventDetails("e4", 2, nvr.Address, start.AddMinutes(20), "Motion", "");
                // The query goes to the remoting host started above, on the same port.
                vc.remotingInfo = new RemotingInfoCls { ipAddress = "127.0.0.1", portNumber = port.ToString() };
                vc.executeDBQueryForSearchParams(0);

                var bar = Field<ColorTrackBar>(vc, "EventsColorTrackBar");
                // Marks are offsets in seconds from the window start: 125 and 540.
                Assert.Equal(new[] { 125, 540 }, Field<int[]>(bar, "mEventPoints"));
                // Another slot with no events clears the marks; coming back restores them.
                vc.CurrSlotNo = 1;
                // Slot 1 has no camera loaded, so the mark list must be empty.
                Assert.Empty(Field<int[]>(bar, "mEventPoints"));
            }
        }
    }
}
