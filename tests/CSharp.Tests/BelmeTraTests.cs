/*
 * Drives a BelmeTra view hosted on a shown form against an in-process NvrServer. The tests cover
 * live MPEG and ACC video, recorded-video search with playback commands, file playback, optical
 * and digital PTZ presets, the panic alarm and the toolbar events. Each test builds a Host, which
 * starts the server and shows the form, and disposes it at the end. Private fields and protected
 * methods are reached by reflection. Waiting is done by polling with Host.Wait, which pumps the
 * message loop so that work the view posts to the UI thread runs on the test thread.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using NvrStandIn;
using PelneMex;
using Xunit;
using BelmeTraCtrl = PelneMex.VideoControls.BelmeTra;

namespace CSharp.Tests
{
    /// <summary>003 BelmeTra on a form against the stand-in NVR. BelmeTra takes the NVR as a plain address (it probes the
    /// RTSP port 5554 + camera on it and asks http://address/vz-cgi/... for the stream), so the NVR runs on port 80 with
    /// its RTSP ports from 5554.</summary>
    public class BelmeTraTests
    {
        /// <summary>
        /// Holds one server, form and view per test. Field initialisers run in declaration order,
        /// so the server is started before the form and view are created.
        /// </summary>
        private sealed class Host : IDisposable
        {
            public readonly NvrServer Nvr = new NvrServer(80, "admin", "admin").Start();
            public readonly Form Form = new Form { ClientSize = new Size(428, 300) };
            public readonly BelmeTraCtrl View = new BelmeTraCtrl { Dock = DockStyle.Fill };

            public Host()
            {
                Form.Controls.Add(View);
                Form.Show();
                // Lets the form's pending show and layout messages run before any test calls into
                // the view.
                Application.DoEvents();
            }

            public void Init(CommonLib.VideoCodec codec, CommonLib.PlayerMode mode, CommonLib.EPtzType ptz = CommonLib.EPtzType.Optical)
            {
                View.init("127.0.0.1", 1, "Camera 1", "", Nvr.User, Nvr.Password, 10, ptz, false, 0, false, codec, mode, "NVR");
            }

            /// <summary>
            /// Reads a private instance field of the view by name. A misspelt name makes GetField
            /// return null, so the call throws NullReferenceException; a wrong T throws
            /// InvalidCastException.
            /// </summary>
            public T Field<T>(string name) { return (T)typeof(BelmeTraCtrl).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(View); }

            public bool Wait(Func<bool> done, int seconds = 30)
            {
                // Polls every 50 ms until done returns true or the deadline passes, pumping
                // messages before each check, and returns false on timeout. Wait(() => false, n)
                // serves as a plain n-second pump.
                for (DateTime until = DateTime.Now.AddSeconds(seconds); DateTime.Now < until; System.Threading.Thread.Sleep(50))
                {
                    Application.DoEvents();
                    if (done()) return true;
                }
                return false;
            }

            /// <summary>A press of one of the control's buttons, as the mouse gives it.</summary>
            public void Press(string button, bool release = true)
            {
                Control b = Field<Control>(button);
                // OnMouseDown and OnMouseUp are protected virtual members of Control, so invoking
                // them through Control's MethodInfo runs the button's own override, as a left
                // click at (2, 2) would. With release false the button is left held down.
                MethodInfo down = typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance);
                down.Invoke(b, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0) });
                if (release)
                    typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance)
                        .Invoke(b, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0) });
            }

            /// <summary>
            /// Empty whenever the label is hidden, so tests treat "" as no status message shown.
            /// </summary>
            public string Status { get { Label l = Field<Label>("mLblStatus"); return l.Visible ? l.Text : ""; } }

            public void Dispose()
            {
                // Video is stopped first and the server last, so the server goes away only after
                // the view and form are gone.
                View.stopVideo();
                Form.Close();
                Form.Dispose();
                Nvr.Stop();
            }
        }

        [Fact]
        public void LiveMpegDecodesTheCamerasFramesAndCapturesTheFrameShown()
        {
            using (var h = new Host())
            {
                h.Init(CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.Live);
                h.View.playVideo(CommonLib.PlayerMode.Live);
                Bitmap frame = null;
                // The lambda stores each attempt in frame, so once Wait succeeds frame holds the
                // captured bitmap; a null result keeps the polling going.
                Assert.True(h.Wait(() => (frame = h.View.getCurrentDispFrame(DateTime.Now)) != null), "no frame; status " + h.Status);
                Assert.Equal("", h.Status);
                // The NVR's test picture has its colour bars in the upper half.
                Color c = frame.GetPixel(frame.Width / 2, frame.Height / 4);
                // A channel sum above 100 rules out a black or near-black sample.
                Assert.True(c.R + c.G + c.B > 100);
                // On screen the picture fills the view and moves while no event is handled: the last eighth of the view
                // shows the lower part of the test picture's colour band (at 82-94 % of its height), moving each frame.
                Rectangle bottom = h.View.RectangleToScreen(new Rectangle(0, h.View.Height * 7 / 8, h.View.Width, h.View.Height / 8));
                ulong[] first = XScreen.Pixels(bottom);
                System.Threading.Thread.Sleep(1500);
                // xUnit compares the two sampled arrays element by element, so any changed sample
                // passes.
                Assert.NotEqual(first, XScreen.Pixels(bottom));
            }
        }

        [Fact]
        public void LiveVideoSetsTheViewsButtonsAndToolbarOnTheUiThread()
        {
            using (var h = new Host())
            {
                var threads = new List<int>();
                // Both handlers are attached before Init, so every Enabled or Visible change the
                // view makes is recorded with the id of the thread that raised it.
                EventHandler seen = (s, e) => { lock (threads) threads.Add(System.Threading.Thread.CurrentThread.ManagedThreadId); };
                h.Field<Control>("btnPrint").EnabledChanged += seen;
                h.Field<Control>("panelPTZRecControls").VisibleChanged += seen;
                h.Init(CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.Live);
                h.View.playVideo(CommonLib.PlayerMode.Live);
                Assert.True(h.Wait(() => h.Field<Control>("btnPrint").Enabled && h.Status == ""), "status " + h.Status);
                lock (threads)
                {
                    Assert.NotEmpty(threads);
                    // Host.Wait pumps on the thread that created the form, so each recorded change
                    // must come from that thread. NotEmpty keeps the test from passing when no
                    // change was seen at all.
                    Assert.All(threads, t => Assert.Equal(System.Threading.Thread.CurrentThread.ManagedThreadId, t));
                }
            }
        }

        [Fact]
        public void LiveAccDrawsTheCameraInTheActiveXViewAndReportsADroppedConnection()
        {
            using (var h = new Host())
            {
                // The server's camera is set to ACC before Init and playVideo reach it.
                h.Nvr.Camera(1).Codec = "acc";
                var dropped = new List<string>();
                h.Init(CommonLib.VideoCodec.ACC, CommonLib.PlayerMode.Live);
                h.View.playVideo(CommonLib.PlayerMode.Live);
                var acc = h.Field<AxNVRVIDEOLib.AxVelnerioVideoCtrl>("ACCLiveVideoCtrl");
                acc.OnUnexpectedDroppedConnection += (s, e) => dropped.Add(e.bstrURL);
                // Success needs the ActiveX view to be visible, at least one strongly coloured
                // sample in its drawing, and no status message.
                Assert.True(h.Wait(() => acc.Visible && Coloured(acc) > 0 && h.Status == ""), "no picture, or status still " + h.Status);

                h.Nvr.Stop();
                // The drop list is checked only once the status reads "Retrying-2" after the
                // server stopped. Its expected URL uses port 5555, which is the RTSP base 5554
                // plus camera 1.
                Assert.True(h.Wait(() => h.Status.StartsWith("Retrying-2")), "status " + h.Status);
                // One drop, of the camera's stream: a retry that brings no picture drops no connection.
                Assert.Equal(new[] { "rtsp://127.0.0.1:5555/camera1.sdp" }, dropped);
            }
        }

        /// <summary>Coloured points of the control's drawing: the camera's picture, not the white monitor text.</summary>
        private static int Coloured(Control c)
        {
            // Draws the control into an off-screen bitmap of its own size, so the count reflects
            // what the control paints rather than what the screen shows.
            using (var bm = new Bitmap(c.Width, c.Height))
            {
                c.DrawToBitmap(bm, new Rectangle(0, 0, c.Width, c.Height));
                int n = 0;
                // Samples every 8th pixel each way, for example 8 * 8 = 64 samples in a 64x64
                // control. White and grey have zero saturation, so only samples above 0.5 count.
                for (int x = 0; x < bm.Width; x += 8)
                    for (int y = 0; y < bm.Height; y += 8)
                        if (bm.GetPixel(x, y).GetSaturation() > 0.5f) n++;
                return n;
            }
        }

        [Fact]
        public void NvrSearchPlaysTheRecordingAndTakesThePlaybackCommands()
        {
            using (var h = new Host())
            {
                // A fresh folder per run, named with a 32-hex-digit Guid, keeps runs from sharing
                // a destination.
                string dest = Path.Combine(Path.GetTempPath(), "BelmeTraTests" + Guid.NewGuid().ToString("N"));
                Directory.CreateDirectory(dest);
                try
                {
                    var seconds = new List<DateTime>();
                    h.View.FinDisplayingSec += (s, t) => seconds.Add(t);
                    h.Init(CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.RecVideo);
                    h.View.RaiseEventForEverySecond = true;
                    DateTime minute = h.Nvr.Now.AddMinutes(-3);
                    // Searches the whole minute three minutes before the server's clock. If the
                    // server reads 10:17:42, the start is 10:14:00 and the window ends at
                    // 10:15:00.
                    DateTime start = new DateTime(minute.Year, minute.Month, minute.Day, minute.Hour, minute.Minute, 0);
                    // A destination that does not exist makes setSearchParams return false, while
                    // the created folder is accepted.
                    Assert.False(h.View.setSearchParams(start, start.AddMinutes(1), Path.Combine(dest, "none")));
                    Assert.True(h.View.setSearchParams(start, start.AddMinutes(1), dest));
                    h.View.playVideo(CommonLib.PlayerMode.RecVideo);
                    // Two reported seconds are needed before the first is checked against the
                    // window, with up to 60 seconds allowed.
                    Assert.True(h.Wait(() => seconds.Count > 1, 60), "status " + h.Status);
                    Assert.True(seconds[0] >= start && seconds[0] < start.AddMinutes(1), seconds[0] + " not in the minute from " + start);

                    h.View.issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal);
                    // Two pumped seconds let events already in flight at the pause arrive before
                    // counting. No further second may be reported in the next three.
                    h.Wait(() => false, 2);
                    int paused = seconds.Count;
                    h.Wait(() => false, 3);
                    Assert.Equal(paused, seconds.Count);

                    h.View.issuePlaybackCommand(CommonLib.PlaybackCmd.Play, CommonLib.PlaybackSpeed.Speed2x);
                    // The speed is read right after the command, so CurrPlayBackSpeed changes
                    // synchronously; only new seconds are awaited.
                    Assert.Equal(CommonLib.PlaybackSpeed.Speed2x, h.View.CurrPlayBackSpeed);
                    Assert.True(h.Wait(() => seconds.Count > paused + 1), "no second after Play");
                    Assert.True(h.View.IsForward());
                    // PlayReverse with normal speed both turns the direction backward and replaces
                    // the 2x speed with SpeedNormal.
                    h.View.issuePlaybackCommand(CommonLib.PlaybackCmd.PlayReverse, CommonLib.PlaybackSpeed.SpeedNormal);
                    Assert.False(h.View.IsForward());
                    Assert.Equal(CommonLib.PlaybackSpeed.SpeedNormal, h.View.CurrPlayBackSpeed);
                }
                finally
                {
                    // Video is stopped before the folder is deleted. An IOException from the
                    // delete is swallowed, so cleanup does not replace the test's own failure.
                    h.View.stopVideo();
                    try { Directory.Delete(dest, true); } catch (IOException) { }
                }
            }
        }

        [Fact]
        public void AccNvrSearchPlaysThroughTheAccPlayerAndTakesThePlaybackCommands()
        {
            // Registers the COM servers before the Host and its view are built.
            ComStandIns.ComServers.Register();
            using (var h = new Host())
            {
                string dest = Path.Combine(Path.GetTempPath(), "BelmeTraTests" + Guid.NewGuid().ToString("N"));
                Directory.CreateDirectory(dest);
                try
                {
                    h.Nvr.Camera(1).Codec = "acc";
                    h.Init(CommonLib.VideoCodec.ACC, CommonLib.PlayerMode.RecVideo);
                    DateTime minute = h.Nvr.Now.AddMinutes(-3);
                    // Second 58 with a 4-second window spans a minute boundary: for a server clock
                    // of 10:17:42 it runs from 10:14:58 to 10:15:02.
                    DateTime start = new DateTime(minute.Year, minute.Month, minute.Day, minute.Hour, minute.Minute, 58);
                    Assert.True(h.View.setSearchParams(start, start.AddSeconds(4), dest));
                    h.View.playVideo(CommonLib.PlayerMode.RecVideo);
                    var player = h.Field<ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl>("ACCPlaybackCtrl");
                    Assert.True(h.Wait(() => player.IsPlaying), "status " + h.Status);
                    h.View.issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal);
                    // IsPaused is checked without waiting, so the pause reaches the ACC player
                    // synchronously.
                    Assert.True(player.IsPaused);
                    h.View.issuePlaybackCommand(CommonLib.PlaybackCmd.Play, CommonLib.PlaybackSpeed.Speed3x);
                    Assert.False(player.IsPaused);
                    Assert.Equal(CommonLib.PlaybackSpeed.Speed3x, h.View.CurrPlayBackSpeed);
                    // Each command maps onto the player's own speed: Play with Speed3x gives
                    // Fwd3X, Rewind with Speed2x gives Rev2X, and FastFwd with Speed4x gives
                    // Fwd4X.
                    Assert.Equal(ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Fwd3X, player.getSpeed());
                    h.View.issuePlaybackCommand(CommonLib.PlaybackCmd.Rewind, CommonLib.PlaybackSpeed.Speed2x);
                    Assert.False(h.View.IsForward());
                    Assert.Equal(ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Rev2X, player.getSpeed());
                    h.View.issuePlaybackCommand(CommonLib.PlaybackCmd.FastFwd, CommonLib.PlaybackSpeed.Speed4x);
                    Assert.True(h.View.IsForward());
                    Assert.Equal(ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl.ePlayback_Speeds.Fwd4X, player.getSpeed());
                }
                finally
                {
                    h.View.stopVideo();
                    try { Directory.Delete(dest, true); } catch (IOException) { }
                }
            }
        }

        [Fact]
        public void FilePlaybackPlaysALocalClipAndAMissingFileIsRefused()
        {
            string folder = Path.Combine(Path.GetTempPath(), "BelmeTraTests" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string clip = Path.Combine(folder, "1-2026-01-02-03_04_00.mp4");
            // ffmpeg from the PATH renders a 4-second, 10 fps, 352x240 mpeg4 test clip, 40 frames
            // in all. The test waits for ffmpeg to exit before any view exists.
            using (var ffmpeg = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("ffmpeg",
                "-v error -f lavfi -i testsrc=size=352x240:rate=10 -t 4 -c:v mpeg4 \"" + clip + "\"") { UseShellExecute = false }))
                ffmpeg.WaitForExit();
            try
            {
                using (var h = new Host())
                {
                    h.Init(CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.FromFile);
                    // A missing file is refused with false and sets the not-available status
                    // before the real clip is opened.
                    Assert.False(h.View.openFile(Path.Combine(folder, "none.mp4")));
                    Assert.Equal("Error displaying Video: File not available", h.Status);
                    Assert.True(h.View.openFile(clip));
                    h.View.playVideo(CommonLib.PlayerMode.FromFile);
                    Bitmap frame = null;
                    Assert.True(h.Wait(() => (frame = h.View.getCurrentDispFrame(DateTime.Now)) != null), "status " + h.Status);
                    h.View.stopVideo();
                    Assert.Equal("Video Stopped", h.Status);
                }
            }
            finally { Directory.Delete(folder, true); }
        }

        [Fact]
        public void OpticalPtzMovesTheCameraByButtonsAndKeysAndGoesToAPresetSetThroughTheNvr()
        {
            using (var h = new Host())
            {
                NvrCamera cam = h.Nvr.Camera(1);
                // PTZ is enabled on the server camera, and the buttons are pressed without
                // playVideo, so these moves need no running stream.
                cam.Ptz = true;
                h.Init(CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.Live);
                h.Press("btnMoveLeft");
                Assert.Equal(-10, cam.Pan);
                h.Press("btnZoomIn");
                Assert.Equal(2, cam.Zoom);

                MethodInfo key = typeof(BelmeTraCtrl).GetMethod("ProcessCmdKey", BindingFlags.NonPublic | BindingFlags.Instance);
                var msg = Message.Create(h.View.Handle, 0x100, IntPtr.Zero, IntPtr.Zero);
                // ProcessCmdKey gets Keys.Up and tilts to 10. ProcessKeyPreview then gets the
                // second message, and the tilt staying the same over a pumped second shows the
                // movement stopped.
                key.Invoke(h.View, new object[] { msg, Keys.Up });
                Assert.Equal(10, cam.Tilt);
                var up = Message.Create(h.View.Handle, 0x101, IntPtr.Zero, IntPtr.Zero);
                typeof(BelmeTraCtrl).GetMethod("ProcessKeyPreview", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(h.View, new object[] { up });
                int tilt = cam.Tilt;
                h.Wait(() => false, 1);
                Assert.Equal(tilt, cam.Tilt);

                h.View.setPreset(3);
                // The preset is stored at the server as pan, tilt and zoom: here -10, the current
                // tilt and 2.
                Assert.Equal(new[] { -10, tilt, 2 }, cam.Presets[3]);
                h.Press("btnMoveRight");
                h.Press("btnMoveRight");
                // Each right press adds 10, so two presses take pan from -10 through 0 to 10, and
                // goToPreset brings it back to -10.
                Assert.Equal(10, cam.Pan);
                h.View.goToPreset(3);
                Assert.Equal(-10, cam.Pan);
            }
        }

        [Fact]
        public void DigitalPresetsAreKeptInTheXmlStoreAndReadBackByTheNextView()
        {
            // The store file is named from the address and camera number. Deleting it first means
            // the second view can only read what the first one wrote.
            string store = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                "CalraNia/CommonFiles/DigitalPresets/127.0.0.1-1-digitalPresets.xml");
            File.Delete(store);
            using (var h = new Host())
            {
                h.Init(CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.Live, CommonLib.EPtzType.Digital);
                var mpeg = h.Field<PelneMex.VideoControls.ADMpegVideo>("adMpegCtrl");
                // Sets the digital zoom values directly on the private MPEG control, so
                // setPreset(4) has a distinctive width of 200 to save.
                mpeg.mfDZoomValue = 2;
                mpeg.mfDZoomRectWidth = 200;
                h.View.setPreset(4);
                Assert.Contains("200", File.ReadAllText(store));
            }
            using (var h = new Host())
            {
                h.Init(CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.Live, CommonLib.EPtzType.Digital);
                var mpeg = h.Field<PelneMex.VideoControls.ADMpegVideo>("adMpegCtrl");
                // The new view starts without the saved width and gets it back only through
                // goToPreset.
                Assert.NotEqual(200, mpeg.mfDZoomRectWidth);
                h.View.goToPreset(4);
                Assert.Equal(200, mpeg.mfDZoomRectWidth);
            }
            File.Delete(store);
        }

        [Fact]
        public void PanicRaisesTheNvrAlarmAndToolbarButtonsRaiseTheirEvents()
        {
            using (var h = new Host())
            {
                h.Init(CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.Live);
                var alerts = new List<string>();
                var buttons = new List<CommonLib.BtnType>();
                h.View.ButtonMouseDown += (s, b, e) => buttons.Add(b);
                // Opens the server's alert stream for all cameras with the admin credentials and
                // keeps the response open while panic is pressed.
                var request = (System.Net.HttpWebRequest)System.Net.WebRequest.Create("http://" + h.Nvr.Address + "/vz-cgi/receiveAlerts?allCams=1");
                request.Credentials = new System.Net.NetworkCredential("admin", "admin");
                request.PreAuthenticate = true;
                using (var response = request.GetResponse())
                {
                    var reader = new StreamReader(response.GetResponseStream());
                    // A background thread adds each alert line to the locked list. Any read
                    // exception, such as when the response is disposed, ends the thread quietly.
                    new System.Threading.Thread(() => { try { for (string l; (l = reader.ReadLine()) != null;) lock (alerts) alerts.Add(l); } catch (Exception) { } }) { IsBackground = true }.Start();
                    // Panic is pressed only once the server counts one listener, so the alert
                    // cannot be raised before the stream is subscribed.
                    Assert.True(h.Wait(() => h.Nvr.AlertListeners == 1));
                    h.Press("btnPanic");
                    Assert.True(h.Wait(() => { lock (alerts) return alerts.Exists(l => l.StartsWith("1,USERPANIC:") && l.EndsWith("admin:Alert triggered by client application")); }), string.Join("|", alerts));
                }
                h.Press("btnFullScreen");
                h.Press("btnCameraControl");
                h.Press("btnPrint");
                // The handler was attached before the panic press, yet only these three types
                // appear in press order, so pressing panic raised no ButtonMouseDown.
                Assert.Equal(new[] { CommonLib.BtnType.FullScreen, CommonLib.BtnType.CameraControl, CommonLib.BtnType.Print }, buttons.ToArray());
            }
        }
    }
}
