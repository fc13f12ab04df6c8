/*
 * Drives camera 0 of an NVR through two VEPTZController instances. The first connects as optical
 * PTZ, makes a timed continuous move, stores preset 1, steps up and stops, then recalls preset 1,
 * printing the local server's camera position after each step. The second connects as digital PTZ
 * over a 640x480 DigitalPreset view and reports every change through DigitalPTZChanged. It then
 * creates a preset XML file, appends one preset and reads the file back into a Hashtable.
 */
using System;
using System.Collections;
using System.IO;
using NvrStandIn;
using PelneMex;
using SELRABEX.Interfaces;

namespace Examples
{
    /// <summary>Examples.exe SELRABEX [nvr-address user password]: VEPTZController on camera 0 of the NVR (without
    /// arguments a stand-in started here): optical moves, continuous move and stop, presets; then digital PTZ on
    /// a 640x480 view and its presets stored in an XML file.</summary>
    public static class SELRABEX
    {
        public static void Run(string[] args)
        {
            // With fewer than three arguments a local NvrServer starts on a free port; otherwise
            // nvr stays null and every nvr-dependent step below (position printing, Stop) is
            // skipped.
            NvrServer nvr = args.Length < 3 ? new NvrServer(NvrServer.FreePort(), "admin", "admin").Start() : null;
            // All three credentials come either from the local server or from args[0..2].
            string ip = nvr != null ? nvr.Address : args[0], user = nvr != null ? nvr.User : args[1], pwd = nvr != null ? nvr.Password : args[2];
            CommonLib.Encrypted(false);
            var ptz = new VEPTZController();
            ptz.ConnectPTZ(ip, 0, "axis", CommonLib.EPtzType.Optical, user, pwd, CommonLib.VideoCodec.MPEG, null, false);
            // Only the local server exposes Camera(0)'s pan, tilt and zoom, so show prints nothing
            // against a real NVR.
            Action show = () => { if (nvr != null) Console.WriteLine("  camera 0 at pan " + nvr.Camera(0).Pan + " tilt " + nvr.Camera(0).Tilt + " zoom " + nvr.Camera(0).Zoom); };
            Console.WriteLine("continuous move right for half a second, then StopAll");
            // Move starts a motion that lasts until StopAll, so the 500 ms sleep sets how far the
            // camera travels.
            ptz.Move((int)PTZConsts.Direction.RIGHT, 40);
            System.Threading.Thread.Sleep(500);
            ptz.StopAll();
            show();
            ptz.SetPreset(1);
            // setPtzCmd only selects a command and DoPtzOperation sends it, so each step needs
            // both calls; StopMoving ends the upward move.
            ptz.setPtzCmd(CommonLib.PtzCmd.MoveUp);
            ptz.DoPtzOperation();
            ptz.setPtzCmd(CommonLib.PtzCmd.StopMoving);
            ptz.DoPtzOperation();
            Console.WriteLine("preset 1 set, then moved up");
            show();
            // Preset 1 was stored before the move up, so this show can be compared with the one
            // after StopAll.
            ptz.Preset(1);
            Console.WriteLine("back at preset 1");
            show();

            var view = new DigitalPreset(640, 480);
            var digital = new VEPTZController();
            digital.ConnectPTZ(ip, 0, "", CommonLib.EPtzType.Digital, user, pwd, CommonLib.VideoCodec.MJPEG, view, false);
            // Attached after ConnectPTZ, so it reports the changes from the command loop below.
            digital.DigitalPTZChanged += p => Console.WriteLine("  digital zoom " + p.mfDigPreDZoomValue + "%: " + p.mfDigPreZoomRectWidth + "x"
                + p.mfDigPreZoomRectHeight + " at " + p.mfDigPreZoomRectTLX + "," + p.mfDigPreZoomRectTLY);
            foreach (var cmd in new[] { CommonLib.PtzCmd.ZoomIn, CommonLib.PtzCmd.ZoomIn, CommonLib.PtzCmd.MoveRight, CommonLib.PtzCmd.MoveDown, CommonLib.PtzCmd.ZoomOut100 })
            {
                digital.setPtzCmd(cmd);
                digital.DoPtzOperation();
            }
            string file = Path.Combine(Path.GetTempPath(), "SELRABEX-digitalPresets.xml");
            digital.createDigiPresetXmlFile(file);
            digital.AddPresetInXmlFile(file, new DigitalPreset(ip, "Camera 1", 0, 1, 640, 480, 100, 320, 240, 160, 120, 33, 25, 95, 71), false);
            var presets = new Hashtable();
            // readDigitalPresets fills the Hashtable passed by ref; Count is how many presets it
            // read from the file.
            digital.readDigitalPresets(ref presets, file);
            Console.WriteLine("digital presets in " + file + ": " + presets.Count);
            // Only the local server is stopped; neither controller is disconnected here.
            if (nvr != null) nvr.Stop();
        }
    }
}
