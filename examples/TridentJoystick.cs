/*
 * Runs the joystick control against a SimulatedJoystick registered in DirectInput's
 * Manager.Joysticks, so the control's polling reads values this form writes. Key presses set the
 * axes and buttons, and so does a 500 ms timer script when arguments are given. The control is
 * initialised in Shown, polls every 50 ms and raises move, rotate and button events. Each event is
 * echoed to the console and to a list box. The script closes the form after its last position.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.DirectX.DirectInput;

namespace Examples
{
    /// <summary>Examples.exe TridentJoystick [x,y,z[,button] ...]: 037's joystick control polling the stand-in
    /// DirectInput joystick on a 0..100 range, its events listed in the form and on the console. The arrow keys
    /// move the stick, Page Up/Down rotate it and the keys 1-9 press buttons; given positions (0..100, centre 50)
    /// are taken one every half second.</summary>
    public static class TridentJoystick
    {
        /// <summary>
        /// Maps 0..100 onto 0..MaxAxis, multiplying before dividing so small inputs are not
        /// truncated to 0; 50 gives half of MaxAxis.
        /// </summary>
        private static int Raw(int value) => value * SimulatedJoystick.MaxAxis / 100;

        public static void Run(string[] args)
        {
            var joystick = new SimulatedJoystick();
            // Registered before InitJoystick runs in Shown, so the control can find it.
            Manager.Joysticks.Add(joystick);
            // KeyPreview lets the form's KeyDown and KeyUp see keys even when the control or the
            // list box has focus.
            Form form = new Form { Text = "TridentJoystick", ClientSize = new Size(420, 200), KeyPreview = true };
            var control = new TridentJoystickCtrl.TridentJoystick();
            ListBox log = new ListBox { Location = new Point(120, 0), Size = new Size(300, 200) };
            form.Controls.Add(control);
            form.Controls.Add(log);
            // Setting TopIndex to the last item keeps the newest line scrolled into view.
            Action<string> show = text => { Console.WriteLine(text); log.Items.Add(text); log.TopIndex = log.Items.Count - 1; };
            control.JOYSTICKMOVED += (x, y) => show("JOYSTICKMOVED " + x + "," + y);
            control.JOYSTICKROTATED += z => show("JOYSTICKROTATED " + z);
            control.JOYSTICKBUTTONCLICKED += b => show("JOYSTICKBUTTONCLICKED " + b);
            form.KeyDown += (s, e) =>
            {
                // Each key press moves an axis by a tenth of the raw range, clamped to 0..MaxAxis;
                // ten presses go from one end to the other.
                int step = SimulatedJoystick.MaxAxis / 10;
                switch (e.KeyCode)
                {
                    case Keys.Left: joystick.X = Math.Max(0, joystick.X - step); break;
                    case Keys.Right: joystick.X = Math.Min(SimulatedJoystick.MaxAxis, joystick.X + step); break;
                    case Keys.Up: joystick.Y = Math.Max(0, joystick.Y - step); break;
                    case Keys.Down: joystick.Y = Math.Min(SimulatedJoystick.MaxAxis, joystick.Y + step); break;
                    case Keys.PageUp: joystick.Z = Math.Min(SimulatedJoystick.MaxAxis, joystick.Z + step); break;
                    case Keys.PageDown: joystick.Z = Math.Max(0, joystick.Z - step); break;
                    // D1..D9 map to button indices 0..8; the slot stays set until KeyUp clears it,
                    // so the button reads as held while the key is down.
                    default: if (e.KeyCode >= Keys.D1 && e.KeyCode <= Keys.D9) joystick.Buttons[e.KeyCode - Keys.D1] = 0x80; break;
                }
            };
            form.KeyUp += (s, e) => { if (e.KeyCode >= Keys.D1 && e.KeyCode <= Keys.D9) joystick.Buttons[e.KeyCode - Keys.D1] = 0; };
            form.Shown += (s, e) =>
            {
                // InitJoystick needs the window handle, which exists by Shown; 0 and 100 give the
                // range the script's values use.
                show("InitJoystick: " + control.InitJoystick(form.Handle, 0, 100));
                control.SETPOLLINGINTERVAL(50);
                control.STARTPOLLINGJOYSTICK();
            };
            int next = 0;
            // The timer is enabled only when arguments are given; otherwise keys are the only
            // input.
            Timer script = new Timer { Interval = 500, Enabled = args.Length > 0 };
            script.Tick += (s, e) =>
            {
                // This runs on the tick after the last entry, so N positions close the form about
                // (N+1) x 500 ms after start; two positions close it at about 1.5 s.
                if (next == args.Length) { script.Stop(); control.STOPPOLLINGJOYSTICK(); form.Close(); return; }
                string[] v = args[next++].Split(',');
                joystick.X = Raw(int.Parse(v[0])); joystick.Y = Raw(int.Parse(v[1])); joystick.Z = Raw(int.Parse(v[2]));
                // Buttons are cleared on every step, so a button held in one entry is released in
                // the next unless given again; the optional fourth field is 1-based.
                Array.Clear(joystick.Buttons, 0, joystick.Buttons.Length);
                if (v.Length > 3) joystick.Buttons[int.Parse(v[3]) - 1] = 0x80;
                // next has already been advanced, so args[next - 1] is the entry just applied.
                show("stick at " + args[next - 1]);
            };
            Application.Run(form);
        }
    }
}
