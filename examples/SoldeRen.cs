using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using com.mivibex.SoldeRen;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe SoldeRen [camIndex] [Optical|Digital|None] [nvrAddress user password]: the live MJPEG
    /// view of one camera (of the stand-in NVR started here when no address is given) with its tool bar: the
    /// PTZ and preset buttons act on the camera, the print button saves the frame on view to a PNG file, the
    /// other buttons and the clicks are printed; "Alert" toggles the alert text, "Stop NVR" takes the stand-in
    /// down so the view retries and gives up (RetryLimitReached).</summary>
    public static class SoldeRen
    {
        public static void Run(string[] args)
        {
            int cam = args.Length > 0 ? int.Parse(args[0]) : 0;
            var ptz = args.Length > 1 ? (CommonLib.EPtzType)Enum.Parse(typeof(CommonLib.EPtzType), args[1], true) : CommonLib.EPtzType.Optical;
            NvrServer nvr = args.Length > 2 ? null : new NvrServer(NvrServer.FreePort(), "admin", "admin").Start();
            string address = nvr != null ? nvr.Address : args[2], user = args.Length > 3 ? args[3] : "admin", password = args.Length > 4 ? args[4] : "admin";

            var form = new Form { Text = "MivibexMJPGControl - " + address + " camera " + cam, ClientSize = new Size(480, 330) };
            var view = new MivibexMJPGControl { Dock = DockStyle.Fill, TotalReconnAttempts = 3 };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 30 };
            var alert = new Button { Text = "Alert" };
            var stop = new Button { Text = "Stop NVR", Enabled = nvr != null };
            buttons.Controls.AddRange(new Control[] { alert, stop });
            form.Controls.Add(view);
            form.Controls.Add(buttons);

            view.setAlertText("MOTION");
            view.setAlertTextColor(Color.Red);
            bool alertOn = false;
            alert.Click += (s, e) => view.setAlertTextVisible(alertOn = !alertOn);
            stop.Click += (s, e) => { nvr.GoDown(); stop.Enabled = false; };
            view.ButtonMouseDown += (s, type, e) =>
            {
                Console.WriteLine("button " + type);
                if (type != CommonLib.BtnType.Print) return;
                DateTime time = DateTime.Now;
                using (Bitmap frame = view.getCurrentDispFrame(ref time))
                {
                    if (frame == null) return;
                    string file = Path.Combine(Path.GetTempPath(), "SoldeRen-frame.png");
                    frame.Save(file);
                    Console.WriteLine("frame of " + time.ToString("HH:mm:ss.fff") + " saved to " + file);
                }
            };
            view.MJPGControl_MouseDown += (s, e) => Console.WriteLine("video clicked");
            view.RetryLimitReached += () => { Console.WriteLine("RetryLimitReached"); view.stopLiveVideo(); };
            form.Load += (s, e) =>
            {
                view.init(address, cam, "Camera " + (cam + 1), "", user, password, 10, ptz, false, false, 0, false);
                view.showToolBarButtons(true, true, true, true, true, true, ptz != CommonLib.EPtzType.None, true);
                view.showLiveVideo();
            };
            form.FormClosed += (s, e) => { view.stopLiveVideo(); if (nvr != null) nvr.Stop(); };
            Application.Run(form);
        }
    }
}
