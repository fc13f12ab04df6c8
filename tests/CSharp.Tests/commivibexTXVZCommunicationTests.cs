/*
 * Checks that a camera list fetched from a local NVR server on a free port is parsed into cameras
 * with the expected fields, and that a wrong password makes the fetch fail with HTTP 401.
 */
using System.Linq;
using System.Net;
using com.mivibex.TXVZCommunication;
using NvrStandIn;
using PelneMex;
using Xunit;

namespace CSharp.Tests
{
    public class commivibexTXVZCommunicationTests
    {
        [Fact]
        public void CameraListIsFetchedFromTheNvrAndParsedIntoCameras()
        {
            CommonLib.Encrypted(false);
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            {
                // Only camera 1 gets motion recording, so it should parse as ALWAYS_ALARM_ON while
                // camera 0, left at its defaults, parses as ALWAYS.
                nvr.Camera(1).MotionRecording = true;
                nvr.Camera(1).Settings["camUniqueID"] = "LOBBY-1";
                var list = new TXVZCameraList(nvr.Address, "admin", "pw", false, 3000);
                // The list is enumerated without a type, so each item is cast.
                var cams = list.Cast<TXVZCamera>().ToArray();
                Assert.Equal(new[] { 0, 1, 2, 3 }, cams.Select(c => c.camIndex));
                Assert.Equal("Camera 2", cams[1].name);
                Assert.Equal(CodecType.mpeg4, cams[1].codec);
                Assert.Equal(CodecType.mjpeg, cams[0].codec);
                Assert.True(cams[0].isPTZ);
                Assert.False(cams[1].isPTZ);
                Assert.Equal(RecordingMode.ALWAYS_ALARM_ON, cams[1].recordingMode);
                Assert.Equal(RecordingMode.ALWAYS, cams[0].recordingMode);
                Assert.Equal("LOBBY-1", cams[1].uniqueID);
                Assert.Equal(UserLevel.ADMIN, cams[1].userLevel);

                // The failure surfaces from the constructor itself.
                var e = Assert.Throws<WebException>(() => new TXVZCameraList(nvr.Address, "admin", "wrong", false, 3000));
                Assert.Equal(HttpStatusCode.Unauthorized, ((HttpWebResponse)e.Response).StatusCode);
            }
        }
    }
}
