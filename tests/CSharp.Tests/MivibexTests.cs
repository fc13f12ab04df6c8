/*
 * Tests AlertReceiver and VZAlert against an NvrServer on a free local port. Alerts the server
 * pushes reach AlertReceived only for the camera indexes the receiver was given, with their
 * category, description, snapshot URL and time. Polling raises ZERVER_DOWN and ZERVER_UP as the
 * server goes away and comes back. A VZAlert keeps its megapixel and fisheye fields through a
 * BinaryFormatter round trip. Handlers run off the test thread, so every shared list is locked.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using Mivibex.Controls;
using Mivibex.Lib;
using NvrStandIn;
using PelneMex;
using Xunit;

namespace CSharp.Tests
{
    public class MivibexTests
    {
        private static bool WaitFor(Func<bool> done, int ms = 10000)
        {
            // Checks every 50 ms, at most ms/50 times (200 checks for 10 s), and returns the last
            // result so the caller can assert on it.
            for (int i = 0; i < ms / 50 && !done(); i++) Thread.Sleep(50);
            return done();
        }

        [Fact]
        public void AlertReceiverRaisesEachKindOfAlertFromTheCamerasItListensToWithItsSnapshot()
        {
            CommonLib.Encrypted(false);
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            {
                var got = new List<VZAlert>();
                // The receiver listens only to camera indexes 1 and 2.
                var rx = new AlertReceiver(nvr.Address, new short[] { 1, 2 }, "admin", "pw");
                rx.AlertReceived += a => { lock (got) got.Add(a); };
                rx.startAlerts(false);
                try
                {
                    // Alerts are sent only once the NvrServer counts the listener; alerts sent
                    // before that would not reach the receiver.
                    Assert.True(WaitFor(() => nvr.AlertListeners == 1));
                    // Camera 0 is not in the list, so this alert must not be raised; the exact
                    // sequence compared below would fail if it were.
                    nvr.SendAlert("CAMMD", 0, "not listened to");
                    foreach (var kind in NvrServer.AlertKinds) nvr.SendAlert(kind, 2);
                    Assert.True(WaitFor(() => { lock (got) return got.Count >= NvrServer.AlertKinds.Length; }));
                    // The pause gives any extra or late alert time to arrive before the whole
                    // sequence is compared.
                    Thread.Sleep(200);
                    Assert.Equal(NvrServer.AlertKinds, got.Select(a => a.getCategory()));
                    Assert.All(got, a => Assert.Equal(2, a.getCameraIndex()));
                    // Camera index 2 appears as "Camera 3" in the description text.
                    Assert.Equal("Motion detected on Camera 3", got[0].getDescription());
                    Assert.Equal("Motion Detected in Region 1", got[1].getDescription());
                    Assert.Equal("USERPANIC from admin: Panic", got[2].getDescription());
                    Assert.StartsWith("VIZIONX Alert: Object seen", got[3].getDescription());
                    Assert.Equal("ACOUSTIC SENSOR Alert: Sound detected", got[5].getDescription());
                    Assert.Equal("Video lost on Camera 3", got[6].getDescription());
                    // The snapshot string holds the credentials and the camera index, with the
                    // query separator written as "&amp;".
                    Assert.Contains("http://admin:pw@" + nvr.Address + "/vz-cgi/snapshot?camIndex=2&amp;year=" + nvr.Now.Year, got[0].getSnapShot1());
                    Assert.True(Math.Abs((got[0].getAlertTime() - nvr.Now).TotalSeconds) < 10);
                }
                finally { rx.stopAlerts(); }
            }
        }

        [Fact]
        public void PollingReportsTheNvrDownAndUpAgain()
        {
            CommonLib.Encrypted(false);
            using (var nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start())
            {
                var got = new List<string>();
                var rx = new AlertReceiver(nvr.Address, new short[] { 0 }, "admin", "pw");
                rx.AlertReceived += a => { lock (got) got.Add(a.getCategory()); };
                rx.startPolling(100);
                try
                {
                    // While the NvrServer is up, polling must raise nothing.
                    Thread.Sleep(500);
                    Assert.Empty(got);
                    nvr.GoDown();
                    Assert.True(WaitFor(() => { lock (got) return got.Contains("ZERVER_DOWN"); }));
                    nvr.ComeBack();
                    Assert.True(WaitFor(() => { lock (got) return got.Contains("ZERVER_UP"); }));
                    // The last category must be ZERVER_UP, so no further down report may follow
                    // the recovery.
                    lock (got) Assert.Equal("ZERVER_UP", got.Last());
                }
                finally { rx.stopPolling(); }
            }
        }

        [Fact]
        public void AnAlertKeepsItsCameraKindWhenSerialized()
        {
            var alert = new VZAlert();
            alert.setIsMegaPixel(true);
            alert.setFishEyeCam(2);
            var stream = new MemoryStream();
            new BinaryFormatter().Serialize(stream, alert);
            stream.Position = 0;
            // Deserializing gives a separate object, so the asserts read the restored fields, not
            // the original ones.
            var copy = (VZAlert)new BinaryFormatter().Deserialize(stream);
            Assert.True(copy.getIsMegaPixelCam());
            Assert.Equal(2, copy.getFishEyeCam());
        }
    }
}
