/*
 * Runs a sequence of NVR CGI calls through one VZCGIControl. With fewer than three arguments it
 * starts a local NvrServer on a free port with admin/admin and points the control at it; otherwise
 * it uses the address, user and password from the arguments. The credentials are set before any
 * query, each result is printed, and one snapshot is saved to the temp folder. The server is
 * stopped at the end only if it was started here.
 */
using System;
using System.IO;
using JaldeVan;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe JaldeVan [nvr-address user password]: VZCGIControl pointed at the NVR by its NVRIP,
    /// USERNAME and PASSWORD (without arguments at a stand-in NVR started here): queries, camera control,
    /// recording settings, URLs, a snapshot saved to a file, admin calls.</summary>
    public static class JaldeVan
    {
        public static void Run(string[] args)
        {
            // nvr stays null when three arguments are given, and every later choice between the
            // server and args rests on that null.
            NvrServer nvr = args.Length < 3 ? new NvrServer(NvrServer.FreePort(), "admin", "admin").Start() : null;
            // Selects plain http for the NVR URLs (the ProtocolPrefix switch) before the control
            // is built.
            CommonLib.Encrypted(false);
            var cgi = new VZCGIControl(nvr != null ? nvr.Address : args[0]);
            cgi.USERNAME = nvr != null ? nvr.User : args[1];
            cgi.PASSWORD = nvr != null ? nvr.Password : args[2];
            Console.WriteLine("NVR " + cgi.NVRIP + " time " + cgi.getZerverTime(0) + ", version " + cgi.getVersion() + ", admin " + cgi.isUserAdmin());
            Console.Write("cameras:\n" + cgi.getCamList());
            Console.WriteLine("live RTSP of camera 1: " + cgi.getLiveViewRTSP_URL(1));
            // Searches all of today, 00:00 to 23:59; month and day are cast to short, while the
            // year is passed as int.
            Console.WriteLine("first recording today: " + cgi.findFirstRecording(0, (short)DateTime.Now.Month, (short)DateTime.Now.Day, DateTime.Now.Year, 0, 0, 23, 59));
            Console.WriteLine("move camera 0 left: " + cgi.moveCamera(0, "", "LEFT") + ", to 30/10/2: " + cgi.moveCameraToCoord(0, 30, 10, 2, 1));
            Console.WriteLine("lock out camera 0: " + cgi.cameraLockOut(0, 1, 1) + ", motion recording on camera 1: " + cgi.startCamMDRecording(1, 1)
                + ", 10 fps: " + cgi.setFrameRate(1, 10));
            Console.WriteLine("live MJPEG URL: " + cgi.getLiveMjpgUrl(0, 5, "1"));
            string file = Path.Combine(Path.GetTempPath(), "JaldeVan-snapshot.jpg");
            // The using block disposes the image even if Save throws, and the null check skips
            // saving when no snapshot came back.
            using (var img = cgi.getCurrentSnapshot(0))
                if (img != null) { img.Save(file); Console.WriteLine("current snapshot of camera 0 (" + img.Width + "x" + img.Height + ") saved to " + file); }
            Console.WriteLine("snapshot a minute ago: " + (cgi.getSnapshot(0, DateTime.Now.AddMinutes(-1)) != null));
            Console.WriteLine("panic alarm on camera 0: " + cgi.raiseAlarm(0, "Example"));
            // Only a server started here is stopped.
            if (nvr != null) nvr.Stop();
        }
    }
}
