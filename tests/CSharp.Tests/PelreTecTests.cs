/*
 * Drives the PelreTec playback control on a real form against an NvrServer started for each test.
 * Helpers show the control, pump Windows messages while polling, raise protected control events
 * and read private fields by reflection. The tests cover timed playback and its end time, toolbar
 * pause, step, speed and direction, synchronised playback paced by the host's CANDISPSEC grants,
 * the live thumbnail and digital PTZ. They also check captured frames and screen pixels, themes
 * and buttons, and refusals when the NVR clock or connection is wrong. Waits pump the message
 * loop, because much of the control's state changes on the UI thread.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using com.mivibex.Playback;
using NvrStandIn;
using PelneMex;
using Xunit;

namespace CSharp.Tests
{
    public class PelreTecTests
    {
        /// <summary>The control on a shown form, set up as 039 sets it up for camera 0 of the stand-in NVR.</summary>
        private static PelreTec Show(Form form, NvrServer nvr, bool sync = false, bool useIpp = false, int fishEye = 0)
        {
            CommonLib.Encrypted(false);
            var ctl = new PelreTec { Size = new Size(352, 288) };
            form.ClientSize = ctl.Size;
            form.Controls.Add(ctl);
            form.Show();
            // Uses camera index 0 with the NVR's admin/pw account; sync, useIpp and fishEye come
            // from the caller.
            ctl.init(nvr.Address, 0, "Camera 1", "", "admin", "pw", sync, useIpp, false, fishEye, true);
            return ctl;
        }

        /// <summary>
        /// Polls every 20 ms while pumping messages, then asserts the condition once more, so a
        /// timeout fails the test.
        /// </summary>
        private static void WaitFor(Func<bool> condition, int ms = 15000)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            while (!condition() && DateTime.Now < end) Pump(20);
            Assert.True(condition());
        }

        private static void Pump(int ms)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            // DoEvents runs the queued UI work, such as label updates marshalled from the
            // control's threads, while the test thread waits.
            while (DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(10); }
        }

        /// <summary>A whole second some time ago.</summary>
        private static DateTime SecondsAgo(int seconds)
        {
            DateTime t = DateTime.Now.AddSeconds(-seconds);
            // Drops the milliseconds so the start compares equal with CURR_DISP_TIME, which the
            // tests expect on whole seconds.
            return new DateTime(t.Year, t.Month, t.Day, t.Hour, t.Minute, t.Second);
        }

        private static void Play(PelreTec ctl, DateTime t)
        {
            ctl.showVideo(t.Year, t.Month, t.Day, t.Hour, t.Minute, t.Second);
        }

        /// <summary>
        /// Searches child controls recursively and takes the first match; an unknown name throws
        /// IndexOutOfRangeException.
        /// </summary>
        private static Control Find(PelreTec ctl, string name) { return ctl.Controls.Find(name, true)[0]; }

        private static T Field<T>(PelreTec ctl, string name)
        {
            // Reads a private instance field; T must match the field's type or the cast throws.
            return (T)typeof(PelreTec).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(ctl);
        }

        /// <summary>Raises a control's event as WinForms does when the user acts on it.</summary>
        private static void Fire(Control c, string handler, EventArgs e = null)
        {
            // Calls the protected On… method directly, so the event fires even when the control is
            // hidden; the default argument is a single left click at (2,2).
            typeof(Control).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(c, new object[] { e ?? new MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0) });
        }

        private static int CountRed(Bitmap b, Rectangle r)
        {
            int n = 0;
            for (int y = r.Top; y < r.Bottom; y++)
                for (int x = r.Left; x < r.Right; x++)
                {
                    Color c = b.GetPixel(x, y);
                    // Red means a strong red channel with weak green and blue; antialiased edges
                    // can fall outside these bounds.
                    if (c.R > 180 && c.G < 80 && c.B < 80) n++;
                }
            return n;
        }

        [Fact]
        public void PlaysFromTheStartTimeAndStopsAtTheEndTime()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr);
                DateTime start = SecondsAgo(30);
                var shown = new List<DateTime>();
                bool ended = false;
                // Makes the control raise FinDisplayingSec once per second shown.
                ctl.setRaiseEventForEverySecond(true);
                ctl.FinDisplayingSec += (s, v) => shown.Add(ctl.CURR_DISP_TIME);
                // The end handler stops playback itself; ended lets WaitFor see it.
                ctl.PbThread_End += () => { ctl.stopPlayback(); ended = true; };
                // End time 3 s after start: the assert below expects four seconds shown, start to
                // start+3, both ends included.
                ctl.setEndTime(start.AddSeconds(3));
                Play(ctl, start);
                Assert.True(ctl.PlayingVideo);
                WaitFor(() => ended);
                Assert.Equal(new[] { start, start.AddSeconds(1), start.AddSeconds(2), start.AddSeconds(3) }, shown);
                Assert.False(ctl.PlayingVideo);
                Assert.Equal("End Time Reached", Find(ctl, "mLblStatus").Text);
            }
        }

        [Fact]
        public void PauseStepSpeedAndDirectionFromTheToolbar()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                // 30 fps gives the frame counter after the last '-' in the label room to step.
                nvr.Cameras[0].FrameRate = 30;
                var ctl = Show(form, nvr);
                DateTime start = SecondsAgo(40);
                Play(ctl, start);
                WaitFor(() => ctl.CURR_DISP_TIME >= start.AddSeconds(1));

                Fire(Find(ctl, "btnPause"), "OnClick", EventArgs.Empty);
                Control bar = Find(ctl, "lblTime");
                WaitFor(() => bar.Text.Contains("Paused: "));
                string paused = bar.Text;
                DateTime at = ctl.CURR_DISP_TIME;
                // While paused, 1.2 s of pumping changes neither the label nor the shown time.
                Pump(1200);
                Assert.Equal(paused, bar.Text);
                Assert.Equal(at, ctl.CURR_DISP_TIME);

                // At 2X one step shows a frame and skips one.
                ((ComboBox)Find(ctl, "cmbSpeed")).SelectedIndex = 2;
                // Index 2 of the speed box maps to CURRSPEED 1.
                Assert.Equal(1, ctl.CURRSPEED);
                // The frame number is the text after the label's last '-'.
                int frame = int.Parse(paused.Substring(paused.LastIndexOf('-') + 1));
                ctl.ShowNextFrame = true;
                WaitFor(() => bar.Text != paused && bar.Text.Contains("Paused: "));
                int next = int.Parse(bar.Text.Substring(bar.Text.LastIndexOf('-') + 1));
                // A step from frame 28 gives 30; the other case allows the counter to restart at 0
                // when the step crosses into the next second.
                Assert.True(next == frame + 2 || (ctl.CURR_DISP_TIME == at.AddSeconds(1) && next == 0), paused + " -> " + bar.Text);

                ((ComboBox)Find(ctl, "cmbSpeed")).SelectedIndex = 1;
                Fire(Find(ctl, "btnReverse"), "OnClick", EventArgs.Empty);
                // The reverse button clears FORWARD at once, before any frame is shown.
                Assert.False(ctl.FORWARD);
                // Reverse play has to go back at least two seconds before the pause point.
                WaitFor(() => ctl.CURR_DISP_TIME <= at.AddSeconds(-2));
                Assert.StartsWith("Camera 1 - Reverse: ", bar.Text);
                Fire(Find(ctl, "btnForward"), "OnClick", EventArgs.Empty);
                DateTime back = ctl.CURR_DISP_TIME;
                // Forward play is checked to advance two seconds from wherever reverse left it.
                WaitFor(() => ctl.CURR_DISP_TIME >= back.AddSeconds(2));
                Fire(Find(ctl, "btnStop"), "OnClick", EventArgs.Empty);
                Assert.False(ctl.PlayingVideo);
            }
        }

        [Fact]
        public void SyncPlaybackWaitsForTheHostEverySecond()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr, true);
                // The first buffer is the minute's seconds 0-4; play starts at second 3 of it.
                DateTime start = SecondsAgo(70);
                // Moves to second 3 of that minute; at 12:05:47, 70 s back is 12:04:37, which
                // becomes 12:04:03.
                start = start.AddSeconds(3 - start.Second);
                int finished = 0;
                ctl.FinDisplayingSec += (s, v) => finished++;
                Play(ctl, start);
                WaitFor(() => finished == 1);
                Pump(1500);
                // With no grant from the host, no further second finishes within 1.5 s.
                Assert.Equal(1, finished);
                // Each CANDISPSEC = true lets the display thread finish one more second.
                ctl.CANDISPSEC = true;
                WaitFor(() => finished == 2);
                // After the first grant the shown second is still the start; the next grant moves
                // the label to start+1.
                Assert.Equal(start, ctl.CURR_DISP_TIME);
                ctl.CANDISPSEC = true;
                WaitFor(() => finished == 3);
                Assert.Equal("Camera 1 - Playing back: " + start.AddSeconds(1), Find(ctl, "lblTime").Text);
                ctl.stopPlayback();
            }
        }

        [Fact]
        public void SyncPlaybackResumesWhenPlayIsPressedAsThePauseShows()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr, true);
                DateTime start = SecondsAgo(70);
                start = start.AddSeconds(3 - start.Second);
                int finished = 0;
                var resumed = new ManualResetEvent(false);
                // The second finished second signals the watchdog that play resumed.
                ctl.FinDisplayingSec += (s, v) => { if (++finished == 2) resumed.Set(); };
                Play(ctl, start);
                WaitFor(() => finished == 1);
                Control bar = Find(ctl, "lblTime");
                // As soon as the label shows the pause, the handler clears PAUSE on the UI thread,
                // like a user pressing Play right then.
                bar.TextChanged += (s, e) => { if (bar.Text.Contains("Paused: ")) ctl.PAUSE = false; };
                ctl.PAUSE = true;
                // A hang is freed by aborting the display thread, so that the test can fail.
                var thread = Field<Thread>(ctl, "mTDispSyncThread");
                bool hung = false;
                // Watchdog: if no second finishes within 20 s, it records the hang and aborts the
                // display thread so the waits below can end.
                new Thread(() => { if (!resumed.WaitOne(20000)) { hung = true; thread.Abort(); } }).Start();
                ctl.CANDISPSEC = true;
                // The 30 s limit outlasts the watchdog's 20 s, so a hang is reported by the assert
                // rather than a WaitFor timeout.
                WaitFor(() => finished == 2 || hung, 30000);
                Assert.False(hung, "Play waited for the display thread");
                ctl.stopPlayback();
            }
        }

        [Fact]
        public void SyncPlaybackWaitsBeforeItRetriesAnNvrThatWentDown()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr, true);
                Control status = Find(ctl, "mLblStatus");
                int retries = 0;
                // Counts each status change to a fetch failure, one per retry.
                status.TextChanged += (s, e) => { if (status.Text.StartsWith("Fetch request failed")) retries++; };
                Play(ctl, SecondsAgo(70));
                nvr.GoDown();
                Pump(3000);
                ctl.stopPlayback();
                // Three seconds after the NVR goes down there is at least one retry but no more
                // than five, so retries are spaced out.
                Assert.InRange(retries, 1, 5);
            }
        }

        [Fact]
        public void LiveThumbnailShowsTheLiveStreamUntilStopped()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr);
                ctl.SHOWLIVEVIDEO = true;
                // SHOWLIVEVIDEO is set before the start call.
                ctl.startLiveVideoInThumbnail();
                WaitFor(() => Field<Image>(ctl, "mBMLiveImageBuffer") != null);
                // The live buffer has the camera's 352x240 size, not the control's 352x288.
                Assert.Equal(new Size(352, 240), Field<Image>(ctl, "mBMLiveImageBuffer").Size);
                Assert.True(Find(ctl, "mPicThumbNail").Visible);
                // Exactly one live stream is open on the NVR, and stopPlayback closes it.
                Assert.Single(nvr.LiveUids);
                ctl.stopPlayback();
                Assert.Empty(nvr.LiveUids);
                Assert.False(Find(ctl, "mPicThumbNail").Visible);
            }
        }

        [Fact]
        public void DigitalPtzZoomsAndPansByCommandAndKeys()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr);
                ctl.setPTZCmd(CommonLib.PtzCmd.ZoomIn);
                ctl.doPTZOperation();
                // One zoom-in step sets the zoom value to 5 and the zoom rectangle to width
                // 352/1.05, about 335.24.
                Assert.Equal(5f, Field<float>(ctl, "mfDZoomValue"));
                Assert.Equal(352 / 1.05f, Field<float>(ctl, "mfDZoomRectWidth"), 2);
                Assert.True(Find(ctl, "mPicThumbNail").Visible);
                ctl.setPTZCmd(CommonLib.PtzCmd.MoveLeft);
                ctl.doPTZOperation();
                // Moving left stops at the left edge, 0.
                Assert.Equal(0f, Field<float>(ctl, "mfDZoomRectTLX"));
                ctl.setPTZCmd(CommonLib.PtzCmd.MoveRight);
                ctl.doPTZOperation();
                // One move right reaches the right edge, 352 - 335.24 = 16.76, checked to two
                // decimals.
                Assert.Equal(352 - 352 / 1.05f, Field<float>(ctl, "mfDZoomRectTLX"), 2);

                // The + key zooms in, the arrow keys pan (PelreTec.SyncThreads.cs ProcessCmdKey).
                MethodInfo key = typeof(PelreTec).GetMethod("ProcessCmdKey", BindingFlags.NonPublic | BindingFlags.Instance);
                MethodInfo keyUp = typeof(PelreTec).GetMethod("ProcessKeyPreview", BindingFlags.NonPublic | BindingFlags.Instance);
                foreach (Keys k in new[] { Keys.Add, Keys.Up })
                {
                    // 0x100 is WM_KEYDOWN; ProcessKeyPreview gets 0x101, WM_KEYUP, to end each
                    // press.
                    key.Invoke(ctl, new object[] { Message.Create(IntPtr.Zero, 0x100, IntPtr.Zero, IntPtr.Zero), k });
                    keyUp.Invoke(ctl, new object[] { Message.Create(IntPtr.Zero, 0x101, IntPtr.Zero, IntPtr.Zero) });
                }
                // Add took the zoom from 5 to 10, and Up pushed the rectangle's top to 0.
                Assert.Equal(10f, Field<float>(ctl, "mfDZoomValue"));
                Assert.Equal(0f, Field<float>(ctl, "mfDZoomRectTLY"));
                ctl.setPTZCmd(CommonLib.PtzCmd.ZoomOut100);
                ctl.doPTZOperation();
                // ZoomOut100 resets the zoom value to 0.
                Assert.Equal(0f, Field<float>(ctl, "mfDZoomValue"));
            }
        }

        [Fact]
        public void CurrentFrameCarriesTheCameraAndTimeAndTheAlertShowsOnTheVideo()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr);
                DateTime t = DateTime.MinValue;
                // Before any playback there is no frame to return.
                Assert.Null(ctl.getCurrentDispFrame(ref t));
                DateTime start = SecondsAgo(30);
                Play(ctl, start);
                WaitFor(() => ctl.CURR_DISP_TIME >= start.AddSeconds(1));
                ctl.PAUSE = true;
                WaitFor(() => Find(ctl, "lblTime").Text.Contains("Paused: "));
                // Paused again, with no messages handled until the resume below: the woken display
                // thread waits for this thread to show its status, and must not hold the lock that
                // PAUSE takes.
                ctl.PAUSE = true;
                // Sleeps without pumping, so the display thread runs while this thread handles no
                // messages.
                Thread.Sleep(300);
                using (Bitmap frame = ctl.getCurrentDispFrame(ref t))
                {
                    Assert.Equal(new Size(352, 240), frame.Size);
                    Assert.Equal(ctl.CURR_DISP_TIME, t);
                    // Counts red pixels in the 200x50 strip at the bottom left of the 352x240
                    // frame, where the overlay is expected; more than 20 means it was drawn.
                    Assert.True(CountRed(frame, new Rectangle(0, 190, 200, 50)) > 20);
                }
                // Printed again while still paused, the same frame comes back.
                using (Bitmap again = ctl.getCurrentDispFrame(ref t))
                    Assert.Equal(new Size(352, 240), again.Size);

                Func<int> redOnScreen = () =>
                {
                    // Captures 120x40 screen pixels starting 50 px below the control's top-left
                    // corner.
                    Point p = ctl.PointToScreen(Point.Empty);
                    using (var shot = new Bitmap(120, 40))
                    using (Graphics g = Graphics.FromImage(shot))
                    {
                        g.CopyFromScreen(p.X, p.Y + 50, 0, 0, shot.Size);
                        return CountRed(shot, new Rectangle(0, 0, 120, 40));
                    }
                };
                ctl.PAUSE = false;
                Pump(500);
                // With no alert set, that screen area holds no red.
                Assert.Equal(0, redOnScreen());
                ctl.setAlertText("ALERT");
                ctl.setAlertTextVisible(true);
                // The alert is drawn with the next frame that the display thread draws.
                WaitFor(() => redOnScreen() > 20);
                ctl.stopPlayback();
            }
        }

        /// <summary>Pixels of a picture near a colour.</summary>
        private static int Count(Bitmap b, Color c)
        {
            int n = 0;
            for (int y = 0; y < b.Height; y++)
                for (int x = 0; x < b.Width; x++)
                    if (Near(b.GetPixel(x, y), c)) n++;
            return n;
        }

        private static bool Near(Color p, Color c)
        {
            // Colours are near when their R, G and B differences add up to less than 40; alpha is
            // not compared.
            return Math.Abs(p.R - c.R) + Math.Abs(p.G - c.G) + Math.Abs(p.B - c.B) < 40;
        }

        /// <summary>The frame on view after a second of play: camera 0's shade with its orange mark.</summary>
        private static Bitmap PlayedFrame(PelreTec ctl)
        {
            DateTime start = SecondsAgo(30), t = DateTime.MinValue;
            // The mark moves 20 px a second across the 352 px picture and wraps: a start at which it stays whole
            // (35 px) for the next 4 seconds.
            while (start.TimeOfDay.TotalSeconds * 20 % 352 > 352 - 35 - 80) start = start.AddSeconds(-1);
            Play(ctl, start);
            WaitFor(() => ctl.CURR_DISP_TIME >= start.AddSeconds(1));
            ctl.PAUSE = true;
            Pump(300);
            Bitmap frame = ctl.getCurrentDispFrame(ref t);
            Assert.NotNull(frame);
            // More than half the pixels are the camera's shade, and more than 0.5 % are the orange
            // mark.
            Assert.True(Count(frame, Color.FromArgb(40, 60, 90)) > frame.Width * frame.Height / 2);
            Assert.True(Count(frame, Color.Orange) > frame.Width * frame.Height / 200);
            return frame;
        }

        [Fact]
        public void AFisheyeCameraPlaysThroughTheDewarpingEngine()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr, fishEye: 1);
                using (Bitmap frame = PlayedFrame(ctl))
                    Assert.Equal(new Size(600, 400), frame.Size);
                using (var shot = new Bitmap(ctl.Width, 200))
                {
                    using (Graphics g = Graphics.FromImage(shot))
                        g.CopyFromScreen(ctl.PointToScreen(Point.Empty), Point.Empty, shot.Size);
                    // On screen, more than half of the control's top 200 rows show the camera's
                    // shade.
                    Assert.True(Count(shot, Color.FromArgb(40, 60, 90)) > shot.Width * shot.Height / 2);
                }
                ctl.stopPlayback();
            }
        }

        [Fact]
        public void WithUseIppTheAcceleratedDecoderGivesFramesOfTheControlsSize()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr, useIpp: true);
                using (Bitmap frame = PlayedFrame(ctl))
                    Assert.Equal(ctl.Size, frame.Size);
                // On screen (read past the program's own X connection) the frame shows, not a black control.
                ulong[] shown = XScreen.Pixels(ctl.RectangleToScreen(new Rectangle(0, 0, ctl.Width, 200)));
                // Pixels come back as ulong and are cast to int for Color.FromArgb; Near ignores
                // the alpha this yields.
                Assert.True(Array.FindAll(shown, p => Near(Color.FromArgb((int)p), Color.FromArgb(40, 60, 90))).Length > shown.Length / 2);
                ctl.stopPlayback();
            }
        }

        [Fact]
        public void ThemesButtonsAndClicksReachTheHost()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr);
                Control status = Find(ctl, "panelStatusBar"), toolbar = Find(ctl, "panelToolBar");
                ctl.THEME = 1;
                // Theme 1 gives the status bar a light grey colour and a background image.
                Assert.Equal(Color.LightGray, status.BackColor);
                Assert.NotNull(status.BackgroundImage);
                ctl.THEME = 2;
                Assert.Equal(Color.Navy, toolbar.BackColor);
                ctl.SELECTED = true;
                // Selecting the control under theme 2 still leaves a background image on the
                // status bar.
                Assert.NotNull(status.BackgroundImage);

                // The toolbar is shown by hand so that showButtons decides the visibility of its
                // parts.
                toolbar.Visible = true;
                ctl.showButtons(true, true, false, true, false, true, false);
                Assert.False(Find(ctl, "btnLiveVideo").Visible);
                Assert.True(Find(ctl, "panelSearch").Visible);
                Assert.False(Find(ctl, "panelPlayControls").Visible);
                Assert.False(Find(ctl, "btnPrint").Visible);

                var buttons = new List<CommonLib.BtnType>();
                int clicks = 0;
                ctl.Button_MouseDown += (s, type, e) => buttons.Add(type);
                ctl.StreamingPbControl_MouseDown += (s, e) => clicks++;
                Fire(Find(ctl, "btnLiveVideo"), "OnMouseDown");
                Fire(Find(ctl, "btnSync"), "OnMouseDown");
                Fire(Find(ctl, "btnPrint"), "OnMouseDown");
                // BtnType names joined in click order; Fire reaches the hidden btnLiveVideo and
                // btnPrint too.
                Assert.Equal("Live Synchronize Print", string.Join(" ", buttons));
                Fire(ctl, "OnMouseDown");
                Fire(Find(ctl, "mLblStatus"), "OnMouseDown");
                // A press on the control and one on its status label both reach
                // StreamingPbControl_MouseDown.
                Assert.Equal(2, clicks);
            }
        }

        [Fact]
        public void RefusesAStartAfterTheNvrClockAndAnNvrItCannotReach()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr);
                // A start an hour in the future is after the NVR clock and is refused without
                // playing.
                Play(ctl, SecondsAgo(-3600));
                Assert.False(ctl.PlayingVideo);
                Assert.StartsWith("Playback Start time should be less than the Current Nvr time", Find(ctl, "mLblStatus").Text);
                nvr.GoDown();
                Play(ctl, SecondsAgo(30));
                Assert.False(ctl.PlayingVideo);
                // Once the NVR is down, even a valid start is refused and the status names its
                // address.
                Assert.StartsWith("Unable to contact Nvr: " + nvr.Address, Find(ctl, "mLblStatus").Text);
            }
        }
    }
}
