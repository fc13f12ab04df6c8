using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;
using Microsoft.DirectX.DirectInput;
using TridentJoystickCtrl;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>TridentJoystick polling the stand-in DirectInput joystick, on a 0..100 range.</summary>
    public class TridentJoystickTests
    {
        /// <summary>
        /// Maps a 0..100 value onto the raw axis range using integer arithmetic, so 50 gives half
        /// of MaxAxis.
        /// </summary>
        private static int Raw(int value) => value * SimulatedJoystick.MaxAxis / 100;

        private static void Pump(int ms)
        {
            Stopwatch sw = Stopwatch.StartNew();
            while (sw.ElapsedMilliseconds < ms) { Application.DoEvents(); Thread.Sleep(5); }
        }

        private static void Run(Action<SimulatedJoystick, TridentJoystick, List<string>> test)
        {
            Manager.Joysticks.Clear();
            using (var form = new Form())
            using (var control = new TridentJoystick())
            {
                form.Controls.Add(control);
                form.Show();
                // The device list was emptied just before, so InitJoystick has nothing to acquire;
                // handlers are attached before the second, successful call.
                Assert.False(control.InitJoystick(form.Handle, 0, 100));
                var joystick = new SimulatedJoystick();
                Manager.Joysticks.Add(joystick);
                var events = new List<string>();
                control.JOYSTICKMOVED += (x, y) => events.Add("moved " + x + "," + y);
                control.JOYSTICKROTATED += z => events.Add("rotated " + z);
                control.JOYSTICKBUTTONCLICKED += b => events.Add("button " + b);
                Assert.True(control.InitJoystick(form.Handle, 0, 100));
                control.SETPOLLINGINTERVAL(10);
                control.STARTPOLLINGJOYSTICK();
                try { test(joystick, control, events); }
                finally { control.STOPPOLLINGJOYSTICK(); Manager.Joysticks.Clear(); }
            }
        }

        [Fact]
        public void MovesRotationAndButtonsReachTheEvents()
        {
            Run((joystick, control, events) =>
            {
                // Both axes at the centre are expected to raise no event at all, unlike the
                // off-centre moves that follow.
                joystick.X = Raw(50); joystick.Y = Raw(50);
                Pump(200);
                Assert.Empty(events);

                // The raw full scale, MaxAxis, must be reported as 100 on the 0..100 range.
                joystick.X = SimulatedJoystick.MaxAxis;
                Pump(200);
                Assert.Contains("moved 100,50", events);
                events.Clear();

                joystick.X = Raw(50);
                // Z is reported as a rotation on the 0..100 range; with X back at the centre, only
                // a rotation event may appear.
                joystick.Z = 0;
                Pump(200);
                Assert.Contains("rotated 0", events);
                Assert.DoesNotContain(events, e => e.StartsWith("moved"));
                joystick.Z = Raw(50);
                events.Clear();

                // A held button is one click; a second press after a release is another.
                joystick.Buttons[2] = 0x80;
                Pump(200);
                joystick.Buttons[2] = 0;
                Pump(50);
                joystick.Buttons[2] = 0x80;
                Pump(200);
                Assert.Equal(new[] { "button 3", "button 3" }, events);

                // A lost joystick gives no events; plugged in again, it is acquired and polled once more.
                joystick.Unplugged = true;
                joystick.Buttons[2] = 0;
                events.Clear();
                joystick.Y = 0;
                Pump(200);
                Assert.Empty(events);
                joystick.Unplugged = false;
                Pump(200);
                // The Y of 0 set while unplugged is reported once the device is back, as 50,0.
                Assert.Contains("moved 50,0", events);
                control.STOPPOLLINGJOYSTICK();
            });
        }

        [Fact]
        public void DeadZoneAndNoiseFilterHoldBackSmallMoves()
        {
            Run((joystick, control, events) =>
            {
                // Inside the dead zone a move is reported once it is 3 or more away on both axes from the
                // last reported position (0,0 at the start), and then held there.
                joystick.X = Raw(48); joystick.Y = Raw(52);
                Pump(200);
                // Against the last report of 48,52, the move to 49,54 is only 1 and 2 away, so it
                // raises nothing. The move to 45,55 is 3 away on both axes, so it is reported.
                Assert.Equal(new[] { "moved 48,52" }, events);
                joystick.X = Raw(49); joystick.Y = Raw(54);
                Pump(200);
                Assert.Single(events);
                joystick.X = Raw(45); joystick.Y = Raw(55);
                Pump(200);
                Assert.Equal(new[] { "moved 48,52", "moved 45,55" }, events);
                events.Clear();

                // Outside the dead zone the position is reported at every poll.
                joystick.X = Raw(20); joystick.Y = Raw(50);
                Pump(200);
                // More than two identical events within 200 ms shows the position is sent at each
                // 10 ms poll, not only when it changes.
                Assert.True(events.Count > 2 && events.TrueForAll(e => e == "moved 20,50"), string.Join(";", events));
            });
        }
    }
}
