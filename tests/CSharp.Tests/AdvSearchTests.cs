using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using GaldaNia;
using NvrStandIn;
using ObreTor;
using Xunit;
using static PelneMex.CommonLib;

namespace CSharp.Tests
{
    /// <summary>039 AdvSearchCtrl with 047's QuickSearch, against the stand-in NVR whose camera 0 shows motion in the
    /// top right cells (columns 12-15, rows 2-3 of the 20-pixel grid) during its MotionSpans.</summary>
    public class AdvSearchTests : IDisposable
    {
        private const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;
        private readonly NvrServer nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start();
        private readonly Form form = new Form { Width = 900, Height = 450 };
        private readonly AdvSearchCtrl ctl = new AdvSearchCtrl();
        private readonly List<string> boxes = new List<string>();
        private readonly System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer { Interval = 50 };
        /// <summary>Ten minutes before the NVR's clock, which runs at 06:00 or 18:00 of today, hours from this machine's.</summary>
        private DateTime minute;

        public AdvSearchTests()
        {
            PelneMex.CommonLib.Encrypted(false);
            nvr.ClockOffset = DateTime.Today.AddHours(DateTime.Now.Hour < 12 ? 18 : 6) - DateTime.Now;
            nvr.RecordedSince = nvr.Now.AddHours(-1);
            minute = new DateTime(nvr.Now.Ticks / TimeSpan.TicksPerMinute * TimeSpan.TicksPerMinute).AddMinutes(-10);
            form.Controls.Add(ctl);
            form.Show();
            // The control's message boxes ("Search Complete", errors) are read and closed.
            closer.Tick += (s, e) =>
            {
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList())
                {
                    lock (boxes) boxes.Add((string)box.GetType().GetField("msgbox_text", Private).GetValue(box));
                    box.Close();
                }
            };
            closer.Start();
        }

        public void Dispose()
        {
            closer.Dispose();
            form.Dispose();
            nvr.Stop();
        }

        private T Field<T>(string name) { return (T)typeof(AdvSearchCtrl).GetField(name, Private).GetValue(ctl); }

        private void Init(int cam = 0)
        {
            ctl.init(nvr.Address, "NVR", cam, "Camera " + (cam + 1), "", "admin", "pw", false, false, 0, VideoCodec.MJPEG);
        }

        private static void WaitFor(Func<bool> condition, int ms = 30000)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            while (!condition() && DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(20); }
            Assert.True(condition());
        }

        /// <summary>Clicks the grid at these points, as the mouse does.</summary>
        private void Click(params Point[] points)
        {
            var grid = Field<GridControl>("gridSelect");
            foreach (var p in points)
                foreach (string handler in new[] { "OnMouseDown", "OnMouseUp" })
                    typeof(Control).GetMethod(handler, Private).Invoke(grid, new object[] { new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0) });
        }

        /// <summary>Chooses the cells where the camera's motion shows, searches from minute to minute + minutes and presses Search.</summary>
        private void Search(int minutes, bool motion = true)
        {
            Click(new Point(245, 45), new Point(265, 45), new Point(285, 65), new Point(305, 65));
            (motion ? Field<RadioButton>("rbMotion") : Field<RadioButton>("rbObject")).Checked = true;
            DateTime end = minute.AddMinutes(minutes);
            Field<ComboBox>("cmbStartHour").SelectedIndex = minute.Hour;
            Field<ComboBox>("cmbStartMin").SelectedIndex = minute.Minute;
            Field<ComboBox>("cmbEndHour").SelectedIndex = end.Hour;
            Field<ComboBox>("cmbEndMin").SelectedIndex = end.Minute;
            Field<DateTimePicker>("dtPickEndDate").Value = end.Date;
            Field<Button>("btnSearch").PerformClick();
        }

        private string[] Results() { return Field<ComboBox>("cmbSearchRes").Items.Cast<string>().ToArray(); }

        private string Span(int from, int to) { return minute.AddSeconds(from) + " to " + minute.AddSeconds(to); }

        [Fact]
        public void InitShowsTheSnapshotTheNvrTimeAndTheRecordingState()
        {
            Init();
            var snapshot = (Bitmap)Field<GridControl>("gridSelect").BackgroundImage;
            Assert.Equal(new Size(320, 240), snapshot.Size);
            // The camera's shade, not the placeholder's grey.
            Color c = snapshot.GetPixel(300, 230);
            Assert.True(Math.Abs(c.G - 60) < 12 && Math.Abs(c.B - 90) < 12, c.ToString());
            DateTime now = nvr.Now;
            DateTime end = DateTime.Today.AddHours(Field<ComboBox>("cmbEndHour").SelectedIndex).AddMinutes(Field<ComboBox>("cmbEndMin").SelectedIndex);
            Assert.InRange(end, now.AddMinutes(-1), now);
            Assert.Equal(now.AddMinutes(-5).Hour, Field<ComboBox>("cmbStartHour").SelectedIndex);
            Assert.Equal("Camera 1 on NVR (Recording)", Field<StatusBarPanel>("panelCamName").Text);

            // No recording a minute ago.
            nvr.RecordedSince = nvr.Now;
            Init();
            Assert.Equal("Camera 1 on NVR (Not Recording)", Field<StatusBarPanel>("panelCamName").Text);
        }

        [Fact]
        public void ChosenCellsAreNumberedFromTheBottomRowAndFollowTheGridSize()
        {
            Init();
            Click(new Point(245, 45), new Point(305, 65));
            var grid = Field<GridControl>("gridSelect");
            // 321x241 in 20-pixel cells: 16 columns, 12 rows; row 2 from the top is row 9 from the bottom.
            Assert.Equal(new[] { 9 * 16 + 12, 8 * 16 + 15 }, grid.getSelGridArray());
            Field<TextBox>("txtGridSizeX").Text = "40";
            Field<TextBox>("txtGridSizeY").Text = "40";
            Click(new Point(245, 45));
            // 8 columns, 6 rows: a new size starts a new choice.
            Assert.Equal(new[] { 4 * 8 + 6 }, grid.getSelGridArray());
        }

        [Fact]
        public void MotionSearchFindsTheSpanWithMotionAndPlaysIt()
        {
            nvr.Camera(0).MotionSpans.Add(new KeyValuePair<DateTime, DateTime>(minute.AddSeconds(20), minute.AddSeconds(40)));
            nvr.Camera(0).MotionSpans.Add(new KeyValuePair<DateTime, DateTime>(minute.AddSeconds(85), minute.AddSeconds(90)));
            Init();
            Search(2);
            WaitFor(() => { lock (boxes) return boxes.Contains("Search Complete"); });
            Assert.Equal(new[] { Span(20, 40), Span(85, 90) }, Results());

            // The first result plays from its start.
            Assert.Equal(0, Field<ComboBox>("cmbSearchRes").SelectedIndex);
            var player = Field<com.mivibex.Playback.PelreTec>("mivibexStrPlayback1");
            WaitFor(() => player.CURR_DISP_TIME >= minute.AddSeconds(20));
            Assert.InRange(player.CURR_DISP_TIME, minute.AddSeconds(20), minute.AddSeconds(41));
            player.stopPlayback();
        }

        [Fact]
        public void ObjectSearchFindsWhatDiffersFromTheFirstFrame()
        {
            nvr.Camera(0).MotionSpans.Add(new KeyValuePair<DateTime, DateTime>(minute.AddSeconds(20), minute.AddSeconds(40)));
            Init();
            Search(1, false);
            WaitFor(() => { lock (boxes) return boxes.Contains("Search Complete"); });
            Assert.Equal(new[] { Span(20, 39) }, Results());
            // The search's end plays the first result. It is stopped before the form goes: a playback left running
            // kept the pictures of later tests' display threads from reaching the screen.
            var player = Field<com.mivibex.Playback.PelreTec>("mivibexStrPlayback1");
            WaitFor(() => player.CURR_DISP_TIME >= minute.AddSeconds(20));
            player.stopPlayback();
        }

        [Fact]
        public void StopKeepsTheSpansFoundSoFar()
        {
            // Two hours from two hours back: the search runs for far longer than its first minute takes.
            minute = minute.AddHours(-2);
            nvr.RecordedSince = minute;
            nvr.Camera(0).MotionSpans.Add(new KeyValuePair<DateTime, DateTime>(minute.AddSeconds(20), minute.AddSeconds(40)));
            Init();
            Search(115);
            Thread.Sleep(3000);
            // The results panel shows while searching; its X brings back the panel with Stop.
            Field<Button>("btnHideFill").PerformClick();
            Field<Button>("btnStop").PerformClick();
            Assert.Equal(new[] { Span(20, 40) }, Results());
            WaitFor(() => !Field<Thread[]>("mtSearchThread")[0].IsAlive);
            lock (boxes) Assert.DoesNotContain("Search Complete", boxes);
        }

        [Fact]
        public void SearchPressedAgainWhileSearchingStopsTheOldSearch()
        {
            minute = minute.AddHours(-2);
            nvr.RecordedSince = minute;
            nvr.Camera(0).MotionSpans.Add(new KeyValuePair<DateTime, DateTime>(minute.AddSeconds(20), minute.AddSeconds(40)));
            Init();
            Search(115);
            Thread old = Field<Thread[]>("mtSearchThread")[0];
            Thread.Sleep(1000);
            Field<Button>("btnHideFill").PerformClick();
            Search(1);
            WaitFor(() => { lock (boxes) return boxes.Contains("Search Complete"); });
            Assert.Equal(new[] { Span(20, 40) }, Results());
            WaitFor(() => !old.IsAlive, 5000);
            Field<com.mivibex.Playback.PelreTec>("mivibexStrPlayback1").stopPlayback();
        }
    }
}
