using System.Collections;
using System.IO;
using System.Linq;
using NvrStandIn;
using PelneMex;
using SELRABEX.Interfaces;
using Xunit;

namespace CSharp.Tests
{
    public class SELRABEXTests
    {
        /// <summary>
        /// Clears the encryption flag, then connects to camera 0 at the server's plain address with
        /// the test credentials. The final false sits where the HTTPS test passes true for its
        /// encrypted connection.
        /// </summary>
        private static VEPTZController Connect(NvrServer nvr, string brand, CommonLib.EPtzType type, CommonLib.VideoCodec codec, DigitalPreset preset = null)
        {
            CommonLib.Encrypted(false);
            var ptz = new VEPTZController();
            ptz.ConnectPTZ(nvr.Address, 0, brand, type, "admin", "pw", codec, preset, false);
            return ptz;
        }

        /// <summary>
        /// A command takes two calls: setPtzCmd stores it and DoPtzOperation carries it out, so
        /// every command in these tests goes through this pair.
        /// </summary>
        private static void Do(VEPTZController ptz, CommonLib.PtzCmd cmd)
        {
            ptz.setPtzCmd(cmd);
            ptz.DoPtzOperation();
        }

        [Fact]
        public void OpticalPtzStepsThroughCamMoveAndMovesAxisCamerasContinuouslyUntilStopped()
        {
            // FreePort picks an unused port and Start runs the server, which the using block
            // disposes when the test ends.
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            {
                var cam = nvr.Camera(0);
                var ptz = Connect(nvr, "", CommonLib.EPtzType.Optical, CommonLib.VideoCodec.MPEG);
                Assert.True(ptz.IsPTZConnected());
                // With the empty brand each command is one fixed step: the single MoveLeft is
                // expected to leave pan at -10, and the two ZoomIn commands to leave zoom at 3.
                Do(ptz, CommonLib.PtzCmd.MoveLeft);
                Do(ptz, CommonLib.PtzCmd.ZoomIn);
                Do(ptz, CommonLib.PtzCmd.ZoomIn);
                Assert.Equal(new[] { -10, 0, 3 }, new[] { cam.Pan, cam.Tilt, cam.Zoom });
                // ZoomOut100 must take zoom to 1 in one command, which is more than a single step
                // down from 3.
                Do(ptz, CommonLib.PtzCmd.ZoomOut100);
                Assert.Equal(1, cam.Zoom);

                // Reconnecting with the "axis" brand gives continuous movement: the camera keeps
                // moving until StopMoving or StopAll. The tilt gained is checked only as positive
                // because its size depends on timing.
                ptz = Connect(nvr, "axis", CommonLib.EPtzType.Optical, CommonLib.VideoCodec.MPEG);
                Do(ptz, CommonLib.PtzCmd.MoveUp);
                Assert.Equal("up", cam.Moving);
                Do(ptz, CommonLib.PtzCmd.StopMoving);
                Assert.Equal("", cam.Moving);
                Assert.True(cam.Tilt > 0);

                // Move takes a direction cast to int and a speed, and the speed of 80 must reach
                // the camera unchanged.
                ptz.Move((int)PTZConsts.Direction.RIGHT, 80);
                Assert.Equal("right", cam.Moving);
                Assert.Equal(80, cam.MoveSpeed);
                ptz.StopAll();
                Assert.Equal("", cam.Moving);
                // Pan was -10 after the first part, so any rightward motion leaves it greater.
                Assert.True(cam.Pan > -10);

                // After DisconnectPTZ a Move must not start the camera, so Moving stays empty.
                ptz.DisconnectPTZ();
                ptz.Move((int)PTZConsts.Direction.LEFT, 80);
                Assert.Equal("", cam.Moving);
            }
        }

        [Fact]
        public void AnEncryptedConnectionSendsItsCommandsOverHttps()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            {
                var cam = nvr.Camera(0);
                // Unlike Connect, this builds the controller by hand so it can pass the HTTPS
                // address and true as the last argument.
                CommonLib.Encrypted(false);
                var ptz = new VEPTZController();
                ptz.ConnectPTZ(nvr.HttpsAddress, 0, "axis", CommonLib.EPtzType.Optical, "admin", "pw", CommonLib.VideoCodec.MPEG, null, true);
                ptz.Move((int)PTZConsts.Direction.RIGHT, 80);
                Assert.Equal("right", cam.Moving);
                ptz.StopAll();
                Assert.Equal("", cam.Moving);
                ptz.SetPreset(3);
                Assert.True(cam.Presets.ContainsKey(3));

                // ConnectPTZ is called again on the same controller, switching to the empty brand
                // while staying on HTTPS. The step must move pan by exactly 10 from wherever the
                // continuous move left it.
                ptz.ConnectPTZ(nvr.HttpsAddress, 0, "", CommonLib.EPtzType.Optical, "admin", "pw", CommonLib.VideoCodec.MPEG, null, true);
                int pan = cam.Pan;
                Do(ptz, CommonLib.PtzCmd.MoveLeft);
                Assert.Equal(pan - 10, cam.Pan);
            }
        }

        [Fact]
        public void SetPresetStoresThePositionOnTheNvrAndPresetReturnsToIt()
        {
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            {
                var cam = nvr.Camera(0);
                var ptz = Connect(nvr, "", CommonLib.EPtzType.Optical, CommonLib.VideoCodec.MPEG);
                // From 0,0 one MoveRight gives pan 10, and preset 3 stores that position on the
                // server.
                Do(ptz, CommonLib.PtzCmd.MoveRight);
                ptz.SetPreset(3);
                Do(ptz, CommonLib.PtzCmd.MoveDown);
                Do(ptz, CommonLib.PtzCmd.MoveRight);
                // Pan 20 and tilt -10 show the camera has left the stored position before it is
                // recalled.
                Assert.Equal(new[] { 20, -10 }, new[] { cam.Pan, cam.Tilt });
                ptz.Preset(3);
                Assert.Equal(new[] { 10, 0 }, new[] { cam.Pan, cam.Tilt });
                // Writing preset 11 straight into the server's table makes a recall possible
                // there, so an unchanged pan shows the controller refused the number rather than
                // the server lacking it.
                cam.Presets[11] = new[] { 90, 90, 1 };
                ptz.Preset(11);   // above the 10 supported presets: nothing is sent
                Assert.Equal(10, cam.Pan);
            }
        }

        [Fact]
        public void DigitalPtzZoomsAndPansTheZoomRectangleOnMjpegOnly()
        {
            // The server is not started: the digital commands in this test work on the
            // DigitalPreset the controller was given.
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw"))
            {
                var preset = new DigitalPreset(640, 480);
                var ptz = Connect(nvr, "", CommonLib.EPtzType.Digital, CommonLib.VideoCodec.MJPEG, preset);
                int changes = 0;
                // The handler checks that each change event carries the very preset passed to
                // Connect, and counts the events for the assertion below.
                ptz.DigitalPTZChanged += p => { Assert.Same(preset, p); changes++; };
                // A zoom value of 100 halves the 640x480 view to 320x240 at the top left, since
                // width is 640 / (1 + 100/100).
                ptz.increaseDZoom(100);
                Assert.Equal(new[] { 320f, 240f, 0f, 0f }, new[] { preset.mfDigPreZoomRectWidth, preset.mfDigPreZoomRectHeight, preset.mfDigPreZoomRectTLX, preset.mfDigPreZoomRectTLY });
                Do(ptz, CommonLib.PtzCmd.MoveRight);
                // MoveRight pans by half the rectangle's width: 0 + 320/2 = 160.
                Assert.Equal(160f, preset.mfDigPreZoomRectTLX);
                Assert.Equal(new[] { 33f, 1f, 95f, 47f }, new[] { preset.mfDigPreTNMarkTLX, preset.mfDigPreTNMarkTLY, preset.mfDigPreTNMarkBRX, preset.mfDigPreTNMarkBRY });
                // Another 160 reaches 320, which is also the rightmost left edge the 320-wide
                // rectangle can have inside 640.
                Do(ptz, CommonLib.PtzCmd.MoveRight);   // clamped at the right edge
                Assert.Equal(320f, preset.mfDigPreZoomRectTLX);
                // ZoomIn adds 5 to the value, giving 105, and the width follows the same rule: 640
                // / 2.05 ≈ 312.195, compared to three decimals.
                Do(ptz, CommonLib.PtzCmd.ZoomIn);
                Assert.Equal(105f, preset.mfDigPreDZoomValue);
                Assert.Equal(640f / 2.05f, preset.mfDigPreZoomRectWidth, 3);
                Do(ptz, CommonLib.PtzCmd.ZoomOut100);
                // ZoomOut100 restores the unzoomed state: value 0, the full 640 width and the left
                // edge back at 0.
                Assert.Equal(new[] { 0f, 640f, 0f }, new[] { preset.mfDigPreDZoomValue, preset.mfDigPreZoomRectWidth, preset.mfDigPreZoomRectTLX });
                Assert.Equal(4, changes);

                var mpeg = new DigitalPreset(640, 480);
                // With MPEG the digital commands change nothing: the value stays 0, and the shared
                // counter, which the new handler would also raise, stays at 4.
                ptz = Connect(nvr, "", CommonLib.EPtzType.Digital, CommonLib.VideoCodec.MPEG, mpeg);
                ptz.DigitalPTZChanged += p => changes++;
                Do(ptz, CommonLib.PtzCmd.ZoomIn);
                Assert.Equal(0f, mpeg.mfDigPreDZoomValue);
                Assert.Equal(4, changes);
            }
        }

        [Fact]
        public void DigitalPresetsAreStoredInTheXmlFileAndReadBackForTheirNvr()
        {
            // GetTempFileName creates the file and the finally deletes it whatever happens;
            // createDigiPresetXmlFile prepares it for the presets added next.
            string file = Path.GetTempFileName();
            try
            {
                var ptz = new VEPTZController();
                ptz.createDigiPresetXmlFile(file);
                ptz.AddPresetInXmlFile(file, new DigitalPreset("10.0.0.5", "Gate", 0, 3, 640, 480, 100, 320, 240, 160, 0, 33, 1, 95, 47), false);
                // This preset has the same address, camera 0 and number 3 as the one before. The
                // read below returns its values, so the later entry is the one that counts.
                ptz.AddPresetInXmlFile(file, new DigitalPreset("10.0.0.5", "Gate", 0, 3, 640, 480, 50, 426.5f, 320, 10, 20, 3, 5, 88, 67), false);
                ptz.AddPresetInXmlFile(file, new DigitalPreset("10.0.0.5", "Gate", 0, 4, 2, 10f, -60f, 0.5f), true);

                var presets = new Hashtable();
                // readDigitalPresets selects presets by the address and camera the controller is
                // connected to, so the controller connects before reading.
                ptz.ConnectPTZ("10.0.0.5", 0, "", CommonLib.EPtzType.Optical, "admin", "pw", CommonLib.VideoCodec.MJPEG, null, false);
                Assert.True(ptz.readDigitalPresets(ref presets, file));
                Assert.Equal(2, presets.Count);
                var p3 = (DigitalPreset)presets[3];
                // The mfCtrlWidth and mfCtrlHeight values of 640x480 come back from the file as
                // well as the zoom fields.
                Assert.Equal(new[] { 50f, 426.5f, 320f, 10f, 20f, 640f, 480f, 88f }, new[] { p3.mfDigPreDZoomValue, p3.mfDigPreZoomRectWidth, p3.mfDigPreZoomRectHeight, p3.mfDigPreZoomRectTLX, p3.mfDigPreZoomRectTLY, p3.mfCtrlWidth, p3.mfCtrlHeight, p3.mfDigPreTNMarkBRX });
                var p4 = (DigitalPreset)presets[4];
                Assert.Equal(2, p4.miFisheyeMode);
                Assert.Equal(new[] { 10f, -60f, 0.5f }, new[] { p4.mfFisheyePan, p4.mfFisheyeTilt, p4.mfFisheyeZoom });

                var other = new Hashtable();
                ptz.ConnectPTZ("10.0.0.6", 0, "", CommonLib.EPtzType.Optical, "admin", "pw", CommonLib.VideoCodec.MJPEG, null, false);
                Assert.True(ptz.readDigitalPresets(ref other, file));
                Assert.Empty(other);
                Assert.False(ptz.readDigitalPresets(ref other, file + ".none"));
            }
            finally { File.Delete(file); }
        }

        [Fact]
        public void EachCameraReadsOnlyItsOwnDigitalPresetsWhenTheFileHoldsOtherCamerasAndNvrs()
        {
            string file = Path.GetTempFileName();
            // The message box of a failed read is closed, so that the read returns.
            using (var closer = new System.Windows.Forms.Timer { Interval = 50 })
            try
            {
                // A WinForms Timer ticks only while the UI thread pumps messages, as a modal box
                // does, so each tick closes every open form whose type name is MessageBoxForm and
                // lets the blocked call go on.
                closer.Tick += (s, e) => { foreach (var box in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList()) box.Close(); };
                closer.Start();
                var ptz = new VEPTZController();
                ptz.createDigiPresetXmlFile(file);
                ptz.AddPresetInXmlFile(file, new DigitalPreset("10.0.0.5", "Gate", 0, 3, 640, 480, 100, 320, 240, 160, 0, 33, 1, 95, 47), false);
                ptz.AddPresetInXmlFile(file, new DigitalPreset("10.0.0.5", "Yard", 1, 3, 640, 480, 50, 426.5f, 320, 10, 20, 3, 5, 88, 67), false);
                ptz.AddPresetInXmlFile(file, new DigitalPreset("10.0.0.6", "Yard", 0, 4, 640, 480, 50, 426.5f, 320, 10, 20, 3, 5, 88, 67), false);
                foreach (var cam in new[] { 0, 1 })
                {
                    var presets = new Hashtable();
                    ptz.ConnectPTZ("10.0.0.5", cam, "", CommonLib.EPtzType.Optical, "admin", "pw", CommonLib.VideoCodec.MJPEG, null, false);
                    Assert.True(ptz.readDigitalPresets(ref presets, file));
                    Assert.Equal(new object[] { 3 }, presets.Keys.Cast<object>());
                    Assert.Equal(cam == 0 ? 100f : 50f, ((DigitalPreset)presets[3]).mfDigPreDZoomValue);
                }
            }
            finally { File.Delete(file); }
        }
    }
}
