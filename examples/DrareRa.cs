using System;
using System.Drawing;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using DrareRa;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe DrareRa [layout, e.g. FourCam] [nvrAddress user password]: 051's ViewControl, the video
    /// wall, on the cameras of the NVR (the stand-in NVR started here when no address is given). Even slots show
    /// live video, odd slots recordings from 10, 9, 8 ... minutes ago (the Sync button of a recorded tile's tool bar
    /// plays every recorded slot from that tile's second); the remote-control panel below drives the slot
    /// clicked last (transport, speed, step, time jump; PTZ and presets for a live slot). A stand-in database
    /// (RemotingHost, started here) holds three events of camera 2, which the event timeline of a playback slot of
    /// that camera marks when it is clicked. Buttons: alert on slot 0 (with sound), acknowledge all, print slot 0,
    /// PTZ left on slot 0. Joystick by keys: arrows move the highlight (or the selected slot's camera), Enter
    /// selects the highlighted slot, Escape deselects, + and - zoom.</summary>
    public static class DrareRa
    {
        public static void Run(string[] args)
        {
            var layout = args.Length > 0 ? (ViewControl.ViewLayout)Enum.Parse(typeof(ViewControl.ViewLayout), args[0]) : ViewControl.ViewLayout.FourCam;
            NvrServer nvr = args.Length > 1 ? null : new NvrServer(NvrServer.FreePort(), "admin", "admin").Start();
            string address = nvr != null ? nvr.Address : args[1], user = args.Length > 2 ? args[2] : "admin", password = args.Length > 3 ? args[3] : "admin";
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int dbPort = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            var db = RemotingHost.Host.Start(dbPort);
            DateTime start = DateTime.Now.AddMinutes(-10);
            start = start.AddTicks(-(start.Ticks % TimeSpan.TicksPerSecond));
            for (int i = 1; i <= 3; i++)
                db.Db.insertEventDetails("ev" + i, 2, address, start.AddSeconds(i * 150), "Motion", "motion " + i);

            CommonLib.Encrypted(false);
            var form = new JoystickForm { Text = "ViewControl - " + address, ClientSize = new Size(1000, 760) };
            var view = new ViewControl { Dock = DockStyle.Fill, ShowRemoteControl = true };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 30 };
            Button alert = new Button { Text = "Alert 0" }, ack = new Button { Text = "Ack all" }, print = new Button { Text = "Print 0" },
                ptz = new Button { Text = "PTZ left 0" };
            buttons.Controls.AddRange(new Control[] { alert, ack, print, ptz });
            form.Controls.Add(view);
            form.Controls.Add(buttons);

            alert.Click += (s, e) => { view.setAlertText(0, "MOTION"); view.setAlertTime(0, DateTime.Now); view.showAlert(0); view.playAlertSound(0); };
            ack.Click += (s, e) => view.doAckAllAlerts();
            print.Click += (s, e) => view.printContents(0);
            ptz.Click += (s, e) => { view.setPTZCmdForSlot(0, CommonLib.PtzCmd.MoveLeft); view.doPTZOperationForSlot(0); };
            view.AlertAcknowledged += slot => Console.WriteLine("alert acknowledged on slot " + slot);
            view.RemoteControlAdvancedSettingsClicked += (ip, cam) => Console.WriteLine("advanced settings of " + ip + " camera " + cam);
            view.RemoteControlMotionDetectionClicked += (ip, cam) => Console.WriteLine("motion detection of " + ip + " camera " + cam);
            view.camControlMouseDown += slot =>
            {
                view.executeDBQueryForSearchParams((short)slot);
                Console.WriteLine("slot " + slot + " selected");
            };
            form.Joystick = key =>
            {
                switch (key & Keys.KeyCode)
                {
                    case Keys.Left: view.JoystickMoved(0, 50); break;
                    case Keys.Right: view.JoystickMoved(100, 50); break;
                    case Keys.Up: view.JoystickMoved(50, 0); break;
                    case Keys.Down: view.JoystickMoved(50, 100); break;
                    case Keys.Enter: view.JoystickLeftClicked(); break;
                    case Keys.Escape: view.JoystickRightClicked(); break;
                    case Keys.Add: case Keys.Oemplus: view.JoystickRotated(90); break;
                    case Keys.Subtract: case Keys.OemMinus: view.JoystickRotated(10); break;
                    default: return false;
                }
                return true;
            };
            form.Load += (s, e) =>
            {
                view.CamViewLayout = layout;
                view.remotingInfo = new RemotingInfoCls { ipAddress = "127.0.0.1", portNumber = dbPort.ToString() };
                for (short slot = 0; slot < (int)view.TotalCameras; slot++)
                {
                    int cam = (slot / 2 % 2) * 2;
                    bool live = slot % 2 == 0;
                    view.init(slot, "http://", user, password, address, cam.ToString(), "Camera " + (cam + 1), "", "NVR", "", 15, "",
                        cam % 2 == 0, false, false, 0, null, CommonLib.VideoCodec.MJPEG, live ? CommonLib.PlayerMode.Live : CommonLib.PlayerMode.RecVideo);
                    DateTime from = start.AddMinutes(slot / 2);
                    if (!live)
                        view.setSearchParams(slot, from.Year, from.Month, from.Day, from.Hour, from.Minute, from.Second, start.AddMinutes(10), "");
                    view.showVideo(slot);
                }
            };
            form.FormClosed += (s, e) => { view.stopVideo(false); db.Dispose(); if (nvr != null) nvr.Stop(); };
            Application.Run(form);
        }

        /// <summary>The window takes the joystick keys before the focused control: the arrows would move the focus
        /// between the tiles' controls and Enter would click the focused button.</summary>
        private class JoystickForm : Form
        {
            public Func<Keys, bool> Joystick = key => false;

            protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
            {
                return Joystick(keyData) || base.ProcessCmdKey(ref msg, keyData);
            }
        }
    }
}
