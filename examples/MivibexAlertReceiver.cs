using System;
using System.Threading;
using Mivibex.Controls;
using Mivibex.Lib;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe MivibexAlertReceiver [nvr-address user password [seconds]]: AlertReceiver on all cameras and
    /// polling of the NVR, printing each alert. Without an address it starts a stand-in NVR, makes a camera
    /// send one alert of each kind, and takes the NVR down and up again.</summary>
    public static class MivibexAlertReceiver
    {
        public static void Run(string[] args)
        {
            NvrServer nvr = args.Length < 3 ? new NvrServer(NvrServer.FreePort(), "admin", "admin").Start() : null;
            CommonLib.Encrypted(false);
            var rx = new AlertReceiver(nvr != null ? nvr.Address : args[0], new short[] { 0, 1, 2, 3 },
                nvr != null ? nvr.User : args[1], nvr != null ? nvr.Password : args[2]);
            rx.AlertReceived += a => Console.WriteLine(a.getAlertTime() + " camera " + a.getCameraIndex() + " " + a.getCategory()
                + ": " + a.getDescription() + (a.getSnapShot1() != null ? "\n    " + a.getSnapShot1() : ""));
            rx.startAlerts(false);
            rx.startPolling(500);
            if (nvr != null)
            {
                while (nvr.AlertListeners == 0) Thread.Sleep(50);
                foreach (string kind in NvrServer.AlertKinds) nvr.SendAlert(kind, 1);
                Thread.Sleep(1000);
                Console.WriteLine("-- the NVR goes down");
                nvr.GoDown();
                Thread.Sleep(1500);
                Console.WriteLine("-- the NVR comes back");
                nvr.ComeBack();
                Thread.Sleep(1500);
            }
            else Thread.Sleep(1000 * (args.Length > 3 ? int.Parse(args[3]) : 30));
            rx.stopPolling();
            rx.stopAlerts();
            if (nvr != null) nvr.Stop();
        }
    }
}
