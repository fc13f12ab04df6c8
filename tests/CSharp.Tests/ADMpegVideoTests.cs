using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using JaldeVan;
using Mivibex.VxPlayListLib;
using NvrStandIn;
using PelneMex;
using PelneMex.VideoControls;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>The stand-in NVR with camera 0 (PTZ, MJPEG recordings) and camera 1 (MPEG-4 recordings), both with an RTSP stream.</summary>
    public sealed class ADMpegVideoNvr : IDisposable
    {
        public readonly NvrServer Server = new NvrServer(NvrServer.FreePort(), "admin", "admin", 2) { RtspBasePort = NvrServer.FreePort() }.Start();
        public void Dispose() { Server.Stop(); }
    }

    public class ADMpegVideoTests : IClassFixture<ADMpegVideoNvr>
    {
        private readonly NvrServer nvr;
        public ADMpegVideoTests(ADMpegVideoNvr fixture) { nvr = fixture.Server; }

        /// <summary>The player on a shown form, set up for a camera as 003 sets it up.</summary>
        private ADMpegVideo Show(Form form, int cam, CommonLib.PlayerMode mode, CommonLib.EPtzType ptz = CommonLib.EPtzType.Digital)
        {
            CommonLib.Encrypted(false);
            var player = new ADMpegVideo { Size = new Size(352, 288) };
            form.ClientSize = player.Size;
            form.Controls.Add(player);
            form.Show();
            player.init(nvr.Address, cam, nvr.Camera(cam).Name, "", nvr.User, nvr.Password, false, false, mode, ptz);
            return player;
        }

        private static void WaitFor(Func<bool> condition, int ms = 20000)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            while (!condition() && DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(20); }
            Assert.True(condition());
        }

        private static void Pump(int ms) { var end = DateTime.Now.AddMilliseconds(ms); while (DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(20); } }

        /// <summary>Raises a mouse event of a control as WinForms does when the user acts on it.</summary>
        private static void Fire(Control c, string handler, MouseButtons button, int x, int y, int delta = 0)
        {
            typeof(Control).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(c, new object[] { new MouseEventArgs(button, 1, x, y, delta) });
        }

        private static void Drag(Control c, int x1, int y1, int x2, int y2)
        {
            Fire(c, "OnMouseDown", MouseButtons.Left, x1, y1);
            Fire(c, "OnMouseMove", MouseButtons.Left, x2, y2);
            Fire(c, "OnMouseUp", MouseButtons.Left, x2, y2);
        }

        private static T Part<T>(ADMpegVideo player, string name) where T : Control { return (T)player.Controls.Find(name, true)[0]; }

        private static string Status(ADMpegVideo player) { var l = Part<Label>(player, "mLblStatus"); return l.Visible ? l.Text : ""; }

        /// <summary>Seconds the player reports as shown, in order.</summary>
        private static List<DateTime> Seconds(ADMpegVideo player)
        {
            var seconds = new List<DateTime>();
            player.setRaiseEventForEverySecond(true);
            player.FinDisplayingSec += (s, t) => { lock (seconds) seconds.Add(t); };
            return seconds;
        }

        private static int Count(List<DateTime> seconds) { lock (seconds) return seconds.Count; }

        private static DateTime Last(List<DateTime> seconds) { lock (seconds) return seconds[seconds.Count - 1]; }

        /// <summary>A copy of the sample clip named as the NVR names its files (camera-yyyy-MM-dd-HH_mm_ss.mp4).</summary>
        private static string Clip(DateTime start)
        {
            string dir = Path.Combine(Path.GetTempPath(), "ADMpegVideoTests");
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "cam1-" + start.ToString("yyyy-MM-dd-HH_mm_ss") + ".mp4");
            File.Copy(RtspNvr.Clip, file, true);
            return file;
        }

        [Fact]
        public void InitShowsTheCameraAndThePlaybackBarsOnlyOutsideLive()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.Live);
                Assert.Equal(nvr.Address, player.NvrIP);
                Assert.Equal("Camera 2", Part<Label>(player, "mLblStatus").Text);
                Assert.False(Part<Panel>(player, "panelStatusBar").Visible);
                Assert.False(player.SHOWPBCTRLS);

                player.init(nvr.Address, 1, "Camera 2", "", nvr.User, nvr.Password, true, false, CommonLib.PlayerMode.RecVideo, CommonLib.EPtzType.Digital);
                Assert.True(Part<Panel>(player, "panelStatusBar").Visible);
                Assert.True(player.SyncPlayback);
            }
        }

        [Fact]
        public void LiveViewPlaysTheRtspStreamAndReconnectsAfterTheNvrWasGone()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.Live);
                var decoder = Part<VEMpeg4DecoderCtrl>(player, "veMpeg4DecoderCtrl1");
                string url = new VZCGIControl(nvr.Address) { USERNAME = nvr.User, PASSWORD = nvr.Password }.getLiveViewRTSP_URL(1);
                url = url.Substring(url.IndexOf("rtsp:"));
                player.playLiveVideo(url);
                DateTime t = DateTime.MinValue;
                WaitFor(() => player.PlayingVideo && decoder.DecodedFrameCtr > 10 && Status(player) == "" && player.getCurrentDispFrame(ref t) != null, 45000);
                // Printed again and again while the display thread replaces the frame on view.
                for (DateTime end = DateTime.Now.AddSeconds(1); DateTime.Now < end; )
                    using (Bitmap frame = player.getCurrentDispFrame(ref t)) Assert.NotNull(frame);
                // On screen the picture moves while no event is handled: the display thread sends its frames on.
                Rectangle shown = player.RectangleToScreen(player.ClientRectangle);
                ulong[] first = XScreen.Pixels(shown);
                Thread.Sleep(1500);
                Assert.NotEqual(first, XScreen.Pixels(shown));

                nvr.Stop();
                WaitFor(() => Status(player).Contains("Reconnecting"), 30000);
                nvr.Start();
                WaitFor(() => Status(player) == "Opening...", 30000);
                WaitFor(() => Status(player) == "" && nvr.RtspSessions.Count == 1);
                Assert.True(player.PlayingVideo);

                player.stopVideo();
                WaitFor(() => nvr.RtspSessions.Count == 0);
            }
        }

        [Fact]
        public void LiveViewStoppedWhileItReconnectsStaysStoppedWhenTheNvrIsBack()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.Live);
                string url = new VZCGIControl(nvr.Address) { USERNAME = nvr.User, PASSWORD = nvr.Password }.getLiveViewRTSP_URL(1);
                player.playLiveVideo(url.Substring(url.IndexOf("rtsp:")));
                WaitFor(() => player.PlayingVideo && Status(player) == "" && nvr.RtspSessions.Count == 1, 45000);
                Pump(6000); // the health check counts the frames before it takes their stop for a lost NVR

                nvr.Stop();
                WaitFor(() => Status(player).Contains("Reconnecting"), 30000);
                nvr.Start();
                // Two probes that reach the NVR again are only counted; Stop is pressed before the third, which resumes.
                FieldInfo successes = typeof(ADMpegVideo).GetField("mNumSuccessfulRTSPConnectionAttempts", BindingFlags.NonPublic | BindingFlags.Instance);
                WaitFor(() => (int)successes.GetValue(player) == 2, 30000);
                player.stopVideo();
                WaitFor(() => Status(player) == "Ready", 15000);
                Pump(4000);
                Assert.Empty(nvr.RtspSessions);
            }
        }

        [Fact]
        public void NvrPlaybackPlaysTheDownloadedRecordingWithPauseStepsAndDirection()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.RecVideo);
                var seconds = Seconds(player);
                DateTime start = nvr.Now.AddMinutes(-2);
                start = new DateTime(start.Year, start.Month, start.Day, start.Hour, start.Minute, 0);
                string dest = Path.Combine(Path.GetTempPath(), "ADMpegVideoTests", "nvr");
                Directory.CreateDirectory(dest);
                player.showVideo(CommonLib.PlayerMode.RecVideo, "", null, start, start.AddMinutes(1), dest, "NVR");
                WaitFor(() => Count(seconds) >= 3);
                Assert.Equal(start, seconds[0]);
                Assert.True(Last(seconds) > start.AddSeconds(1));

                player.PAUSE = true;
                Pump(1500);
                int paused = Count(seconds);
                DateTime shown = player.CURR_DISP_TIME;
                Pump(1500);
                Assert.Equal(paused, Count(seconds));

                player.ShowNextSecond = true;
                WaitFor(() => Count(seconds) == paused + 1);
                Pump(1500);
                Assert.Equal(paused + 1, Count(seconds));
                Assert.True(player.PAUSE);
                Assert.Equal(shown.AddSeconds(1), player.CURR_DISP_TIME);

                player.ShowNextFrame = true;
                WaitFor(() => player.PAUSE && !player.ShowNextFrame);

                Part<ComboBox>(player, "cmbSpeed").SelectedIndex = 3;
                Assert.Equal(2, player.CURRSPEED);
                player.FORWARD = false;
                // No messages are handled before the resume: the paused display thread waits for
                // this thread to show its status, and must not hold the lock that PAUSE takes.
                Thread.Sleep(500);
                player.PAUSE = false;
                WaitFor(() => Count(seconds) > paused + 4);
                DateTime back = Last(seconds);
                WaitFor(() => Last(seconds) < back);
                player.stopPlayback();
            }
        }

        [Fact]
        public void FileAndPlaylistPlaybackTakeTheTimeFromTheFileNames()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.FromFile);
                var seconds = Seconds(player);
                DateTime first = new DateTime(2020, 5, 17, 13, 45, 0), second = first.AddSeconds(10);
                player.showVideo(CommonLib.PlayerMode.FromFile, Clip(first), null, DateTime.Now, DateTime.Now, "", "");
                WaitFor(() => Count(seconds) >= 2);
                Assert.Equal(first, seconds[0]);
                Assert.Equal(first.AddSeconds(1), seconds[1]);
                player.stopPlayback();

                var list = new VxPlayList();
                foreach (DateTime t in new[] { first, second })
                {
                    var item = new VxPlayListItem();
                    item.SetParams(Clip(t), "", "");
                    list.AddTrack(item);
                }
                // As 036 starts a list: the mode decides what the end of the list does.
                player.init("", 0, "", "", "", "", false, false, CommonLib.PlayerMode.FromPlaylist, CommonLib.EPtzType.None);
                lock (seconds) seconds.Clear();
                player.showVideo(CommonLib.PlayerMode.FromPlaylist, "", list, DateTime.MinValue, DateTime.MinValue, "", "");
                WaitFor(() => Count(seconds) > 0 && Last(seconds) >= second, 30000);
                Assert.Equal(first, seconds[0]);
                // The list ends after its last second while this thread is busy: the display thread
                // stops the playback, and must not wait for this thread while it holds the lock that
                // the stop below takes. A hang is freed by aborting the display thread, so that the
                // test can fail.
                WaitFor(() => Last(seconds) == second.AddSeconds(5));
                var display = (Thread)typeof(ADMpegVideo).GetField("mTDisplayThread", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(player);
                var stopped = new ManualResetEvent(false);
                bool hung = false;
                new Thread(() => { if (!stopped.WaitOne(20000)) { hung = true; while (!stopped.WaitOne(500)) display.Abort(); } }).Start();
                Thread.Sleep(1000);
                player.stopPlayback();
                stopped.Set();
                Assert.False(hung, "The stop waited for the display thread");

                // Stopped while the display thread, past a clip's end, waits for this busy thread:
                // the stop ends that thread, and the status bar keeps the stop's text.
                player.init(CommonLib.PlayerMode.FromPlaylist);
                player.showVideo(CommonLib.PlayerMode.FromPlaylist, "", list, DateTime.MinValue, DateTime.MinValue, "", "");
                WaitFor(() => Last(seconds) < second);
                WaitFor(() => Last(seconds) >= second, 30000);
                Thread.Sleep(1500);
                player.stopPlayback();
                Pump(2000);
                Assert.StartsWith("Ready", Part<Label>(player, "lblTime").Text);
            }
        }

        [Fact]
        public void AContainerFetchedAgainWhileItFillsIsCompleteOnlyWhenTheNewFetchIs()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.FromFile);
                var seconds = Seconds(player);
                player.showVideo(CommonLib.PlayerMode.FromFile, Clip(new DateTime(2020, 5, 17, 13, 45, 0)), null, DateTime.Now, DateTime.Now, "", "");
                WaitFor(() => Count(seconds) >= 1);
                player.PAUSE = true;
                const BindingFlags inside = BindingFlags.NonPublic | BindingFlags.Instance;
                object manager = typeof(ADMpegVideo).GetField("mobjContainerMgr", inside).GetValue(player);
                object container = ((System.Collections.Hashtable)manager.GetType().GetField("htContainers", inside).GetValue(manager))[0];
                MethodInfo fetch = container.GetType().GetMethod("fetchVideo", inside);
                PropertyInfo complete = container.GetType().GetProperty("IsFetchComplete");
                fetch.Invoke(container, new object[] { 0, true });
                // Fetched again before the first fetch has filled it: the first one's end does not count for the second.
                fetch.Invoke(container, new object[] { 0, true });
                Assert.False((bool)complete.GetValue(container));
                WaitFor(() => (bool)complete.GetValue(container));
                player.PAUSE = false;
                player.stopPlayback();
            }
        }

        [Fact]
        public void SyncPlaybackShowsEachSecondOnlyWhenReleased()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.FromFile);
                player.SyncPlayback = true;
                var seconds = new List<DateTime>();
                player.FinDisplayingSec += (s, t) => { lock (seconds) seconds.Add(t); };
                DateTime first = new DateTime(2020, 5, 17, 13, 45, 0);
                player.showVideo(CommonLib.PlayerMode.FromFile, Clip(first), null, DateTime.Now, DateTime.Now, "", "");
                WaitFor(() => Count(seconds) == 1);
                Pump(1500);
                Assert.Equal(1, Count(seconds));
                for (int i = 2; i <= 3; i++)
                {
                    player.CANDISPSEC = true;
                    WaitFor(() => Count(seconds) == i);
                    Assert.False(player.CANDISPSEC);
                }
                Assert.Equal(first.AddSeconds(1), Last(seconds));
                player.CANDISPSEC = true;
                player.stopPlayback();
            }
        }

        [Fact]
        public void DigitalPtzZoomsByDragWheelAndThumbnail()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.FromFile);
                var presets = new List<DigitalPreset>();
                player.DigitalPTZChanged += p => presets.Add(p);
                Drag(player, 100, 100, 200, 180);
                Assert.Single(presets);
                Assert.Equal(50, presets[0].mfDigPreDZoomValue);
                Assert.Equal(50, player.mfDZoomValue);
                Assert.True(player.mfDZoomRectWidth < player.Width);

                Cursor.Position = player.PointToScreen(new Point(100, 100));
                Fire(player, "OnMouseWheel", MouseButtons.None, 100, 100, 120);
                Assert.Equal(55, player.mfDZoomValue);
                Fire(player, "OnMouseWheel", MouseButtons.None, 100, 100, -120);
                Assert.Equal(50, player.mfDZoomValue);

                var thumbnail = Part<Panel>(player, "mPicThumbNail");
                float markX = player.mfThumbnailMarkTLX;
                Fire(thumbnail, "OnMouseDown", MouseButtons.Left, 5, 5);
                Fire(thumbnail, "OnMouseUp", MouseButtons.Left, 5, 5);
                Assert.True(player.mfThumbnailMarkTLX < markX);
                Assert.Equal(0, player.mfDZoomRectTLX);
            }
        }

        [Fact]
        public void OpticalPtzSendsTheDragAndTheClickToTheNvr()
        {
            using (var form = new Form())
            {
                var player = Show(form, 0, CommonLib.PlayerMode.Live, CommonLib.EPtzType.Optical);
                NvrCamera cam = nvr.Camera(0);
                int zoom = cam.Zoom, pan = cam.Pan, tilt = cam.Tilt;
                Drag(player, 176, 100, 264, 244);
                WaitFor(() => cam.Zoom == zoom * 4);
                Assert.Equal(pan + 12, cam.Pan);
                Assert.Equal(tilt - 9, cam.Tilt);

                pan = cam.Pan; tilt = cam.Tilt;
                Fire(player, "OnMouseDown", MouseButtons.Left, 88, 144);
                Fire(player, "OnMouseUp", MouseButtons.Left, 88, 144);
                WaitFor(() => cam.Pan != pan);
                Assert.Equal(pan - 25, cam.Pan);   // a quarter of the picture left of its centre, on its middle line
                Assert.Equal(tilt, cam.Tilt);
                Assert.Equal(0, player.mfDZoomValue);
            }
        }

        [Fact]
        public void AlertTextIsDrawnOverThePictureAndThePrintedFrameIsStamped()
        {
            using (var form = new Form { StartPosition = FormStartPosition.Manual, Location = new Point(0, 0) })
            {
                var player = Show(form, 1, CommonLib.PlayerMode.FromFile);
                DateTime t = DateTime.MinValue;
                Assert.Null(player.getCurrentDispFrame(ref t));
                var seconds = Seconds(player);
                player.setAlertTextColor(Color.Lime);
                player.setAlertFont(new Font(FontFamily.GenericSansSerif, 40, FontStyle.Bold));
                player.setAlertText("ALERT");
                player.setAlertTextVisible(true);
                DateTime first = new DateTime(2020, 5, 17, 13, 45, 0);
                player.showVideo(CommonLib.PlayerMode.FromFile, Clip(first), null, DateTime.Now, DateTime.Now, "", "");
                WaitFor(() => Count(seconds) >= 2);
                WaitFor(() => Greens(player) > 100);   // a frame is drawn before its text, so a single look can fall between the two

                player.PAUSE = true;
                Pump(500);
                for (int i = 0; i < 2; i++)
                {
                    Bitmap frame = player.getCurrentDispFrame(ref t);
                    Assert.NotNull(frame);
                    Assert.Equal(player.CURR_DISP_TIME, t);
                    int lime = 0;
                    for (int x = 0; x < frame.Width; x++)
                        for (int y = 0; y < frame.Height; y++)
                            if (frame.GetPixel(x, y).ToArgb() == Color.Lime.ToArgb()) lime++;
                    Assert.True(lime > 20);
                }
                player.setAlertTextVisible(false);
                player.PAUSE = false;
                int shown = Count(seconds);
                WaitFor(() => Count(seconds) > shown + 1);
                Assert.Equal(0, Greens(player));
                player.stopPlayback();
            }
        }

        /// <summary>Pure green pixels on the screen where the alert text stands (the clip's own green bar is to the right of it).</summary>
        private static int Greens(ADMpegVideo player)
        {
            Rectangle r = player.RectangleToScreen(new Rectangle(0, 50, 170, 60));
            using (var shot = new Bitmap(r.Width, r.Height))
            {
                using (var g = Graphics.FromImage(shot)) g.CopyFromScreen(r.Location, Point.Empty, r.Size);
                int n = 0;
                for (int x = 0; x < shot.Width; x++)
                    for (int y = 0; y < shot.Height; y++)
                        if (shot.GetPixel(x, y).ToArgb() == Color.Lime.ToArgb()) n++;
                return n;
            }
        }

        [Fact]
        public void ToolbarButtonsRaiseTheirTypeAndThemesRecolourTheBars()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.FromFile);
                player.showButtons(true, false, true, true, true, true, true);
                var pressed = new List<CommonLib.BtnType>();
                player.Button_MouseDown += (s, b, e) => pressed.Add(b);
                foreach (string b in new[] { "btnLiveVideo", "btnSync", "btnPrint" })
                    Fire(Part<Button>(player, b), "OnMouseDown", MouseButtons.Left, 2, 2);
                Assert.Equal(new[] { CommonLib.BtnType.Live, CommonLib.BtnType.Synchronize, CommonLib.BtnType.Print }, pressed.ToArray());

                var toolbar = Part<Panel>(player, "panelToolBar");
                Assert.Equal(20, toolbar.Height);
                Part<Button>(player, "btnISO").PerformClick();
                Assert.Equal(65, toolbar.Height);
                Part<Button>(player, "btnHide").PerformClick();
                Assert.Equal(20, toolbar.Height);
                Assert.True(Part<Panel>(player, "panelPlayControls").Visible);
                player.showButtons(true, true, true, true, true, true, true);
                Part<Button>(player, "btnToggle").PerformClick();
                Assert.True(Part<Panel>(player, "panelPlayControls").Visible);
                Assert.False(Part<Panel>(player, "panelSearch").Visible);

                var bar = Part<Panel>(player, "panelStatusBar");
                player.THEME = 2;
                Assert.Equal(Color.Navy, bar.BackColor);
                Assert.Equal(Color.Navy, toolbar.BackColor);
                player.THEME = 1;
                Assert.Equal(Color.LightGray, bar.BackColor);
                Image plain = bar.BackgroundImage;
                player.SELECTED = true;
                Assert.NotSame(plain, bar.BackgroundImage);
                Assert.NotNull(bar.BackgroundImage);

                // Fisheye: the mode is kept (002 makes no source record in the dewarping engine; its frames play as they are).
                Fire(Part<Button>(player, "btnFishEye"), "OnMouseDown", MouseButtons.Left, 2, 2);
                Assert.Equal(1, player.FishEyeCam);

                Part<Button>(player, "btnPause").PerformClick();
                Assert.True(player.PAUSE);
                Part<Button>(player, "btnPlay").PerformClick();
                Assert.False(player.PAUSE);
                Part<Button>(player, "btnReverse").PerformClick();
                Assert.False(player.FORWARD);
            }
        }

        [Fact]
        public void TheConnectionProgressBarIsSetOnTheUiThreadAndPutBackWhenStopped()
        {
            using (var form = new Form())
            {
                var player = Show(form, 1, CommonLib.PlayerMode.Live);
                var bar = Part<ProgressBar>(player, "mPBConnectionProgress");
                int ui = Thread.CurrentThread.ManagedThreadId, setOn = 0;
                bar.EnabledChanged += (s, e) => setOn = Thread.CurrentThread.ManagedThreadId;
                Action<string> call = name => typeof(ADMpegVideo).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(player, null);
                call("startConnectionProgressThread");
                WaitFor(() => bar.Value > 0);
                typeof(ADMpegVideo).GetField("mbShowProgressUpdate", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(player, false);
                WaitFor(() => !bar.Enabled, 3000);
                Assert.Equal(ui, setOn);

                // Stopped while its thread sleeps, the bar goes behind the picture again.
                call("startConnectionProgressThread");
                WaitFor(() => player.Controls.GetChildIndex(bar) == 0);
                call("stopConnectionProgressThread");
                WaitFor(() => player.Controls.GetChildIndex(bar) == player.Controls.Count - 1, 3000);
            }
        }
    }
}
