/*
 * Tests MivibexMJPGControl against an NvrServer that each test runs on a free local port with the
 * credentials admin/pw. Show hosts the control on a shown form sized to the control and calls init
 * for one camera. Frames and events arrive asynchronously, so WaitFor pumps the message loop while
 * it polls. Fire and Press call protected Control mouse handlers by reflection to act like a user
 * on the control or on one of its named child buttons. The tests cover live view with
 * downsampling, counting reconnect attempts, optical and digital PTZ with presets, the alert-text
 * overlay, and toolbar and hover events.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using com.mivibex.SoldeRen;
using NvrStandIn;
using PelneMex;
using Xunit;

namespace CSharp.Tests
{
    public class MivibexMJPGControlTests
    {
        /// <summary>The control on a shown form, set up as 024 sets it up for a camera of the stand-in NVR.</summary>
        private static MivibexMJPGControl Show(Form form, NvrServer nvr, int cam, CommonLib.EPtzType ptz)
        {
            // This shared CommonLib setting is switched off before every control is set up; the
            // AlertReceiver tests do the same before they connect.
            CommonLib.Encrypted(false);
            // The control is 352x266, while the frames the first test expects are 352x240.
            var ctl = new MivibexMJPGControl { Size = new Size(352, 266), ViewFR = 10 };
            form.ClientSize = ctl.Size;
            form.Controls.Add(ctl);
            form.Show();
            // The display name is 1-based ("Camera 1" for index 0), and the user and password
            // match those the NvrServer was created with, or the stream would not be authorised.
            ctl.init(nvr.Address, cam, "Camera " + (cam + 1), "", "admin", "pw", 10, ptz, false, false, 0, false);
            return ctl;
        }

        private static void WaitFor(Func<bool> condition, int ms = 10000)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            // Application.DoEvents lets messages the control posts to the UI thread be handled
            // between checks; polling stops after ms milliseconds (10 s by default).
            while (!condition() && DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(20); }
            // Checking once more after the deadline makes a timeout fail the test instead of
            // passing silently.
            Assert.True(condition());
        }

        private static Bitmap Frame(MivibexMJPGControl ctl)
        {
            // The frame time comes back through the ref parameter and this helper throws it away;
            // before the first frame the result is null, which is what the tests wait on.
            DateTime t = DateTime.MinValue;
            return ctl.getCurrentDispFrame(ref t);
        }

        /// <summary>Raises a mouse event of the control as WinForms does when the user acts on it.</summary>
        private static void Fire(Control c, string handler, EventArgs e = null)
        {
            // The handlers are protected, so reflection is needed. The default arguments are a
            // single left click at (2, 2), and enter/leave calls pass EventArgs.Empty.
            typeof(Control).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(c, new object[] { e ?? new MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0) });
        }

        private static void Press(MivibexMJPGControl ctl, string button, string handler = "OnMouseDown")
        {
            // Find searches all nested children by name; indexing [0] throws if the button is not
            // there.
            Fire(ctl.Controls.Find(button, true)[0], handler);
        }

        [Fact]
        public void LiveViewShowsTheNvrStreamAndEndsItOnStop()
        {
            // Start returns the server itself, so the using block stops it at the end of the test.
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr, 0, CommonLib.EPtzType.None);
                DateTime before = DateTime.Now, t = DateTime.MinValue;
                ctl.showLiveVideo();
                WaitFor(() => Frame(ctl) != null);
                Bitmap frame = ctl.getCurrentDispFrame(ref t);
                Assert.Equal(new Size(352, 240), frame.Size);
                // The frame's time must not be earlier than the moment live view was requested.
                Assert.True(t >= before);
                Assert.Single(nvr.LiveUids);
                ctl.stopLiveVideo();
                // The NvrServer has dropped the live session by the time stopLiveVideo returns,
                // because the check is made straight away.
                Assert.Empty(nvr.LiveUids);

                // Downsampling is turned on before the next showLiveVideo; WaitFor is needed
                // because an older full-width frame can still be current for a while.
                ctl.IsDownsample = true;
                ctl.DownsampleWidth = 176;
                ctl.showLiveVideo();
                WaitFor(() => Frame(ctl).Width == 176);
                ctl.stopLiveVideo();
            }
        }

        [Fact]
        public void LiveViewReconnectsAndRaisesRetryLimitReachedWhenTheNvrIsGone()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr, 0, CommonLib.EPtzType.None);
                // The limit is set to 3 attempts in a row, so RetryLimitReached is raised once
                // that many reconnects fail.
                ctl.TotalReconnAttempts = 3;
                int reached = 0;
                // The handler stops live view so no more reconnects follow; the later 1.5 s wait
                // checks that the event is not raised again.
                ctl.RetryLimitReached += () => { reached++; ctl.stopLiveVideo(); };
                ctl.showLiveVideo();
                WaitFor(() => Frame(ctl) != null);

                nvr.GoDown();
                Thread.Sleep(300);
                nvr.ComeBack();   // one failure, then frames again: the count starts over
                DateTime back = DateTime.Now, t = DateTime.MinValue;
                // Only a frame stamped after the NvrServer returned proves that the reconnect
                // worked.
                WaitFor(() => { ctl.getCurrentDispFrame(ref t); return t > back; });
                Assert.Equal(0, reached);

                nvr.GoDown();
                WaitFor(() => reached == 1);
                // Waits long enough for another attempt cycle, to show that stopping in the
                // handler ended the retries.
                Thread.Sleep(1500);
                Assert.Equal(1, reached);
            }
        }

        [Fact]
        public void OpticalPtzMovesTheCameraAndPresetsAreKeptOnTheNvr()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                // The NvrServer's camera object exposes Pan and Zoom, so the test can read the PTZ
                // state the control sets.
                var cam = nvr.Camera(0);
                var ctl = Show(form, nvr, 0, CommonLib.EPtzType.Optical);
                // Moving left from the start leaves Pan -10 and Zoom 1, which setPreset(2) stores
                // on the NvrServer, as the final assert shows.
                ctl.setPtzCmd(CommonLib.PtzCmd.MoveLeft);
                ctl.DoPtzOperation();
                ctl.setPreset(2);
                // All toolbar flags are on, so the PTZ buttons exist for Press to find.
                ctl.showToolBarButtons(true, true, true, true, true, true, true, true);
                Press(ctl, "btnMoveRight");
                // Pressing and releasing MoveRight takes Pan from -10 back to 0, and ZoomIn then
                // takes Zoom from 1 to 2.
                Press(ctl, "btnMoveRight", "OnMouseUp");
                Press(ctl, "btnZoomIn");
                Assert.Equal(new[] { 0, 2 }, new[] { cam.Pan, cam.Zoom });
                ctl.goToPreset(2);
                Assert.Equal(new[] { -10, 1 }, new[] { cam.Pan, cam.Zoom });
            }
        }

        [Fact]
        public void DigitalPtzZoomsTheCapturedFrameAndDigitalPresetsBringTheZoomBack()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            using (var form = new Form())
            {
                var ctl = Show(form, nvr, 1, CommonLib.EPtzType.Digital);
                // Digital presets are saved as an XML file under the common application data
                // folder, named from the address and camera index; the finally block deletes it so
                // no run leaves a preset behind for the next.
                string presets = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "/CalraNia/CommonFiles/DigitalPresets/" + nvr.Address + "-1-digitalPresets.xml";
                try
                {
                    ctl.showLiveVideo();
                    WaitFor(() => Frame(ctl) != null);
                    // Digital zoom crops the captured frame, so after twenty ZoomIn steps the
                    // frame is expected to be 176x120.
                    for (int i = 0; i < 20; i++) { ctl.setPtzCmd(CommonLib.PtzCmd.ZoomIn); ctl.DoPtzOperation(); }
                    Assert.Equal(new Size(176, 120), Frame(ctl).Size);   // zoom 100: half of 352x240
                    ctl.setPreset(4);
                    // ZoomOut100 brings the frame back to its full 352 width.
                    ctl.setPtzCmd(CommonLib.PtzCmd.ZoomOut100);
                    ctl.DoPtzOperation();
                    Assert.Equal(352, Frame(ctl).Width);
                    ctl.goToPreset(4);
                    Assert.Equal(176, Frame(ctl).Width);
                    // Going to a preset that was never set leaves the current zoom as it is.
                    ctl.goToPreset(5);   // never set
                    Assert.Equal(176, Frame(ctl).Width);
                    ctl.stopLiveVideo();

                    var again = new MivibexMJPGControl { Size = ctl.Size };   // a new view of the camera reads the saved preset
                    form.Controls.Add(again);
                    again.init(nvr.Address, 1, "Camera 2", "", "admin", "pw", 10, CommonLib.EPtzType.Digital, false, false, 0, false);
                    again.showLiveVideo();
                    WaitFor(() => Frame(again) != null);
                    // The new control starts at full width, so only the saved preset carries over
                    // from the first control, not its zoom.
                    Assert.Equal(352, Frame(again).Width);
                    again.goToPreset(4);
                    Assert.Equal(176, Frame(again).Width);
                    again.stopLiveVideo();
                }
                finally { File.Delete(presets); }
            }
        }

        [Fact]
        public void AlertTextIsDrawnOverTheVideoOnlyWhileVisible()
        {
            using (var form = new Form())
            {
                // No init and no NvrServer here: the overlay is drawn on the control even without
                // video.
                var ctl = new MivibexMJPGControl { Size = new Size(200, 100) };
                form.Controls.Add(ctl);
                form.Show();
                // Counts only the pixels that are exactly Color.Blue in what the control paints
                // through DrawToBitmap.
                Func<int> bluePixels = () =>
                {
                    using (var bmp = new Bitmap(ctl.Width, ctl.Height))
                    {
                        ctl.DrawToBitmap(bmp, new Rectangle(Point.Empty, ctl.Size));
                        int n = 0;
                        for (int x = 0; x < bmp.Width; x++)
                            for (int y = 0; y < bmp.Height; y++)
                                if (bmp.GetPixel(x, y).ToArgb() == Color.Blue.ToArgb()) n++;
                        return n;
                    }
                };
                ctl.setAlertText("ALERT");
                ctl.setAlertFont(new Font("Arial", 20f, FontStyle.Bold));
                ctl.setAlertTextColor(Color.Blue);
                // Text, font and colour are all set, but nothing is drawn until the text is made
                // visible.
                Assert.Equal(0, bluePixels());
                ctl.setAlertTextVisible(true);
                Assert.True(bluePixels() > 50);
                ctl.setAlertTextVisible(false);
                Assert.Equal(0, bluePixels());
            }
        }

        [Fact]
        public void ToolBarButtonsAreRaisedAsButtonMouseDownAndHoverShowsTheToolBar()
        {
            // This NvrServer is never started; init only needs its address, because this test
            // shows no video.
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw"))
            using (var form = new Form())
            {
                var ctl = Show(form, nvr, 0, CommonLib.EPtzType.None);
                var pressed = new List<CommonLib.BtnType>();
                ctl.ButtonMouseDown += (s, type, e) => { Assert.Same(ctl, s); pressed.Add(type); };
                int clicks = 0, enters = 0, leaves = 0;
                ctl.MJPGControl_MouseDown += (s, e) => clicks++;
                ctl.MJPGControl_MouseEnter += (s, e) => enters++;
                ctl.MJPGControl_MouseLeave += (s, e) => leaves++;

                // The fifth and seventh flags are false; the test expects btnMoveUp to be hidden
                // while the five buttons pressed below still raise events.
                ctl.showToolBarButtons(true, true, true, true, false, true, false, true);
                var bar = ctl.Controls.Find("panelToolBar", false)[0];
                Assert.True(bar.Visible);
                Assert.False(ctl.Controls.Find("btnMoveUp", true)[0].Visible);
                // Each press must raise ButtonMouseDown with the control as sender and the
                // button's BtnType, in the order of the presses.
                foreach (var b in new[] { "btnFullScreen", "btnPlayback", "btnPanic", "btnFishEye", "btnPrint" }) Press(ctl, b);
                Assert.Equal(new[] { CommonLib.BtnType.FullScreen, CommonLib.BtnType.InstantPlayback, CommonLib.BtnType.Panic,
                                     CommonLib.BtnType.Fisheye, CommonLib.BtnType.Print }, pressed.ToArray());

                Fire(ctl, "OnMouseDown");   // a click on the video itself
                ctl.ClickEnabled = false;
                // With ClickEnabled false, a click on the video no longer raises
                // MJPGControl_MouseDown, so clicks stays at 1.
                Fire(ctl, "OnMouseDown");
                Assert.Equal(1, clicks);

                // In hover mode the toolbar is hidden until the pointer enters the control.
                ctl.setToolBarHover(true);
                Assert.False(bar.Visible);
                // The real cursor is moved because leave handling is expected to look at where the
                // screen cursor is, not only at the event.
                Cursor.Position = ctl.PointToScreen(new Point(10, 50));
                Fire(ctl, "OnMouseEnter", EventArgs.Empty);
                Assert.True(bar.Visible);
                // The cursor is still inside the control, so this leave keeps the toolbar and is
                // not passed on as MJPGControl_MouseLeave; the final count of one leave shows
                // this.
                Fire(ctl, "OnMouseLeave", EventArgs.Empty);
                Assert.True(bar.Visible);   // still over the control: the pointer moved onto a child
                Cursor.Position = ctl.PointToScreen(new Point(-20, -20));
                Fire(ctl, "OnMouseLeave", EventArgs.Empty);
                Assert.False(bar.Visible);
                Assert.Equal(new[] { 1, 1 }, new[] { enters, leaves });
            }
        }
    }
}
