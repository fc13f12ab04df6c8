using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NvrStandIn;
using PelneMex;
using PelneMex.VideoControls;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>The stand-in NVR with one camera whose RTSP stream is at Url.</summary>
    public sealed class RtspNvr : IDisposable
    {
        public readonly NvrServer Server;
        public readonly string Url;

        public RtspNvr()
        {
            // Two free ports are taken, one for the server's own address and one for RTSP, and Url
            // is built on the RTSP port for camera 0.
            int rtsp = FreePort();
            Server = new NvrServer(FreePort(), "admin", "admin", 1) { RtspBasePort = rtsp }.Start();
            Url = "rtsp://127.0.0.1:" + rtsp + "/camera0.sdp";
        }

        public void Dispose() { Server.Stop(); }

        public static int FreePort()
        {
            // Port 0 makes the system choose a free loopback port, which is read back and then
            // released for the server to use.
            TcpListener l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        /// <summary>
        /// Unlike the WaitFor in SyncPlaybackTests, this returns false on timeout instead of
        /// asserting, and sleeps without pumping window messages.
        /// </summary>
        public static bool WaitFor(Func<bool> condition, int ms = 10000)
        {
            Stopwatch sw = Stopwatch.StartNew();
            while (!condition())
            {
                if (sw.ElapsedMilliseconds > ms) return false;
                Thread.Sleep(50);
            }
            return true;
        }

        /// <summary>The sample clip: 6 s of test pattern, MPEG-4 part 2, 160x120, 25 fps, a key frame each second.</summary>
        public static string Clip
        {
            get
            {
                DirectoryInfo d = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                while (!File.Exists(Path.Combine(d.FullName, "tests", "data", "testsrc-mpeg4.mp4"))) d = d.Parent;
                return Path.Combine(d.FullName, "tests", "data", "testsrc-mpeg4.mp4");
            }
        }
    }

    public class VEMpeg4DecoderTests : IClassFixture<RtspNvr>
    {
        /// <summary>
        /// All decoders here share this registry path; Cached reads the RTSP session cache under
        /// its Options subkey.
        /// </summary>
        private const string RegPath = @"HKEY_CURRENT_USER\Software\VEMpeg4DecoderTests";
        private readonly RtspNvr nvr;

        public VEMpeg4DecoderTests(RtspNvr nvr) { this.nvr = nvr; }

        private static VEMpeg4DecoderCtrl Decoder(bool display = false)
        {
            VEMpeg4DecoderCtrl d = new VEMpeg4DecoderCtrl();
            // With display, the control's handle is created before init; decoders without display
            // are never given a handle.
            if (display) d.CreateControl();
            d.init(display, RegPath);
            return d;
        }

        [Fact]
        public void InitMakesTheQueue()
        {
            VEMpeg4DecoderCtrl d = new VEMpeg4DecoderCtrl();
            Assert.False(d.Initialized);
            // Before init there is no queue, so reading QueueSize throws NullReferenceException.
            Assert.Throws<NullReferenceException>(() => d.QueueSize);
            d.init(false, RegPath);
            Assert.True(d.Initialized);
            Assert.Equal(0, d.QueueSize);
            Assert.Null(d.getCurrentDecodedImg());
        }

        [Fact]
        public void LoadFileReadsFramesRateAndSeconds()
        {
            VEMpeg4DecoderCtrl d = Decoder();
            Assert.True(d.loadFile(RtspNvr.Clip, 160, 120));
            // 150 frames at 25 fps matches the clip's 6 s.
            Assert.Equal(150, d.TotalFrames);
            Assert.Equal(6.0, d.TotalSeconds, 6);
            Assert.Equal(25.0, d.FileFrameRate, 6);
            d.stopDecoding();
        }

        [Fact]
        public void LoadFileRefusesMissingShortAndFastClips()
        {
            string dir = Path.Combine(Path.GetTempPath(), "VEMpeg4DecoderTests");
            Directory.CreateDirectory(dir);
            VEMpeg4DecoderCtrl d = Decoder();
            Assert.False(d.loadFile(Path.Combine(dir, "none.mp4"), 160, 120));
            // Two clips are generated with ffmpeg's testsrc, one 0.5 s at 25 fps and one 2 s at 50
            // fps, and both must be refused just like the missing file. ffmpeg must be on the PATH
            // for this test.
            foreach (string clip in new[] { "rate=25:duration=0.5", "rate=50:duration=2" })
            {
                string file = Path.Combine(dir, clip.Replace(':', '_') + ".mp4");
                Process.Start(new ProcessStartInfo("ffmpeg", "-nostdin -v error -y -f lavfi -i testsrc=size=64x48:" + clip +
                    " -c:v mpeg4 \"" + file + "\"") { UseShellExecute = false }).WaitForExit();
                Assert.False(d.loadFile(file, 64, 48), clip);
            }
        }

        [Fact]
        public void LoadRtspCachesTheSessionAndStopTearsItDown()
        {
            VEMpeg4DecoderCtrl d = Decoder();
            int parsed = 0;
            d.OnFileParsed += (s, e) => parsed++;
            // Loading the RTSP URL must raise OnFileParsed once and open exactly one server
            // session. Its id and URL then appear in the registry cache, and stopDecoding must
            // remove both the server session and the cache entry.
            Assert.True(d.loadFile(nvr.Url, 352, 240));
            Assert.Equal(1, parsed);
            string session = nvr.Server.RtspSessions.Keys.Single();
            Assert.True(RtspNvr.WaitFor(() => Cached().ContainsKey(session) && Cached()[session] == nvr.Url));
            d.stopDecoding();
            Assert.True(RtspNvr.WaitFor(() => !nvr.Server.RtspSessions.ContainsKey(session) && !Cached().ContainsKey(session)));
        }

        private static Dictionary<string, string> Cached()
        {
            // A null result, as when nothing is cached, is treated as an empty dictionary.
            return CommonNetworkingLib.getCachedRTSPSessionInfo(RegPath + @"\Options") ?? new Dictionary<string, string>();
        }

        [Fact]
        public void StartDecodingLiveQueuesAtMostTwoFrames()
        {
            VEMpeg4DecoderCtrl d = Decoder();
            Assert.True(d.loadFile(nvr.Url, 352, 240));
            d.startDecoding(nvr.Url);
            Assert.True(RtspNvr.WaitFor(() => d.DecodedFrameCtr > 10));
            // More than ten frames have been decoded, yet the live queue holds only 2. Taking one
            // leaves 1, and the frame has the 352x240 size given to loadFile.
            Assert.Equal(2, d.QueueSize);
            VideoFrame f = d.getCurrentDecodedImg();
            Assert.Equal(new Size(352, 240), f.FrameBmp.Size);
            Assert.Equal(1, d.QueueSize);
            Assert.True(d.stopDecoding());
            Assert.True(d.DecodingDone);
        }

        [Fact]
        public void StartDecodingRangeSeeksOneGopEarlier()
        {
            VEMpeg4DecoderCtrl d = Decoder();
            Assert.True(d.loadFile(RtspNvr.Clip, 160, 120));
            Assert.True(d.startDecoding(3, 3, false));
            Assert.True(RtspNvr.WaitFor(() => d.DecodingDone));
            // Only the picture at 3 s is queued; the GOP decoded from 1 s measured the GOP on the way.
            Assert.Equal(1, d.QueueSize);
            VideoFrame f = d.getCurrentDecodedImg();
            Assert.Equal(3.0, f.FrameTimeStamp, 6);
            Assert.Equal("I", f.PictType);
            Assert.True(d.GOPSizeComputed);
            d.stopDecoding();
        }

        [Fact]
        public void GetCurrentDecodedImgTakesFramesInOrderResized()
        {
            VEMpeg4DecoderCtrl d = Decoder();
            Assert.True(d.loadFile(RtspNvr.Clip, 80, 60));
            // With ResizeImage on, each 160x120 frame is scaled to the 80x60 given to loadFile. A
            // file decode queues all 150 frames, unlike the live queue of two.
            d.ResizeImage = true;
            Assert.True(d.startDecoding(0, 6, false));
            Assert.True(RtspNvr.WaitFor(() => d.DecodingDone));
            Assert.Equal(150, d.QueueSize);
            Assert.Equal(150, d.DecodedFrameCtr);
            Assert.Equal(VEMpeg4DecoderCtrl.eDECODER_ERROR_FLAGS.NO_ERROR, d.DecoderErrFlag);
            VideoFrame first = d.getCurrentDecodedImg(), second = d.getCurrentDecodedImg();
            Assert.Equal(148, d.QueueSize);
            Assert.Equal(new Size(80, 60), first.FrameBmp.Size);
            Assert.Equal("I", first.PictType);
            Assert.Equal("P", second.PictType);
            // Taking two frames leaves 148, and consecutive frames are 1/25 s = 0.04 s apart.
            Assert.Equal(0.04, second.FrameTimeStamp - first.FrameTimeStamp, 6);
            // Different pixels at opposite corners show the picture is not blank.
            Assert.NotEqual(first.FrameBmp.GetPixel(5, 5), first.FrameBmp.GetPixel(75, 55));
            d.stopDecoding();
        }

        [Fact]
        public void AbortDecoderEndsAFileDecodeEarly()
        {
            using (Form host = new Form())
            {
                VEMpeg4DecoderCtrl d = new VEMpeg4DecoderCtrl();
                host.Controls.Add(d);
                host.CreateControl();
                d.init(true, RegPath);
                Assert.True(d.loadFile(RtspNvr.Clip, 160, 120));
                Assert.True(d.startDecoding(0, 6, false));
                Thread.Sleep(300);
                // AbortDecoder 300 ms into a full decode must end it within 2 s. The queue then
                // holds between 1 and 100 frames, fewer than the 150 of a complete decode.
                d.AbortDecoder();
                Assert.True(RtspNvr.WaitFor(() => d.DecodingDone, 2000));
                Assert.InRange(d.QueueSize, 1, 100);
                d.stopDecoding();
            }
        }

        [Fact]
        public void PauseHoldsLiveDecodingAndStepUntilResumed()
        {
            using (Form host = new Form())
            {
                VEMpeg4DecoderCtrl d = new VEMpeg4DecoderCtrl();
                host.Controls.Add(d);
                host.Show();
                d.init(true, RegPath);
                d.Controls["txtBoxLiveURL"].Text = nvr.Url;
                ((Button)d.Controls["btnPlay"]).PerformClick();
                Assert.True(RtspNvr.WaitFor(() => d.DecodedFrameCtr > 5));
                d.pauseDecoding();
                Thread.Sleep(300);
                // After 300 ms to settle, the frame counter must not move for the next 500 ms.
                int held = d.DecodedFrameCtr;
                Thread.Sleep(500);
                Assert.Equal(held, d.DecodedFrameCtr);
                // Step decodes the next frame and draws it itself, the display thread asleep.
                ((Button)d.Controls["btnStep"]).PerformClick();
                // After the step, mIsDisplayFrameAvailable must still be false.
                Assert.False(d.mIsDisplayFrameAvailable);
                d.pauseDecoding();
                Assert.True(RtspNvr.WaitFor(() => d.DecodedFrameCtr > held + 3));
                d.stopDecoding();
            }
        }

        [Fact]
        public void DisplayOffReleasesTheLiveFramesItDoesNotDraw()
        {
            using (Form host = new Form())
            {
                VEMpeg4DecoderCtrl d = new VEMpeg4DecoderCtrl();
                host.Controls.Add(d);
                host.Show();
                d.init(true, RegPath);
                d.Controls["txtBoxLiveURL"].Text = nvr.Url;
                ((Button)d.Controls["btnDisplay"]).PerformClick();
                ((Button)d.Controls["btnPlay"]).PerformClick();
                FieldInfo shown = typeof(VEMpeg4DecoderCtrl).GetField("mDisplayFrameBitmap", BindingFlags.NonPublic | BindingFlags.Instance);
                Assert.True(RtspNvr.WaitFor(() => d.DecodedFrameCtr > 5));
                Bitmap undrawn = (Bitmap)shown.GetValue(d);
                bool replaced = RtspNvr.WaitFor(() => shown.GetValue(d) != undrawn);
                d.stopDecoding();
                Assert.True(replaced);
                // Replaced by the next frame, the undrawn one is disposed.
                Assert.Throws<ArgumentException>(() => undrawn.Width);
            }
        }

        [Fact]
        public void PauseAndResumeLoseNoFrameOfAFile()
        {
            using (Form host = new Form())
            {
                VEMpeg4DecoderCtrl d = new VEMpeg4DecoderCtrl();
                host.Controls.Add(d);
                host.Show();
                d.init(true, RegPath);
                // As Open does: load, decode the whole file, then start the display thread.
                Assert.True(d.loadFile(RtspNvr.Clip, 160, 120));
                Assert.True(d.startDecoding(0, 6, false));
                // startDisplayThread is private, so it is invoked by reflection.
                typeof(VEMpeg4DecoderCtrl).GetMethod("startDisplayThread", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(d, null);
                // Three pause and resume pairs, 200 ms apart, during the file decode must still
                // end with all 150 frames decoded.
                for (int i = 0; i < 3; i++)
                {
                    Thread.Sleep(200);
                    d.pauseDecoding();
                    Thread.Sleep(200);
                    d.pauseDecoding();
                }
                Assert.True(RtspNvr.WaitFor(() => d.DecodingDone, 30000));
                Assert.Equal(150, d.DecodedFrameCtr);
                d.stopDecoding();
            }
        }

        [Fact]
        public void StopWhilePausedEndsTheDecoderAndPauseAfterStopIsHarmless()
        {
            using (Form host = new Form())
            {
                VEMpeg4DecoderCtrl d = new VEMpeg4DecoderCtrl();
                host.Controls.Add(d);
                host.Show();
                d.init(true, RegPath);
                d.Controls["txtBoxLiveURL"].Text = nvr.Url;
                ((Button)d.Controls["btnPlay"]).PerformClick();
                Assert.True(RtspNvr.WaitFor(() => d.DecodedFrameCtr > 5));
                ((Button)d.Controls["btnPause"]).PerformClick();
                Thread.Sleep(300);
                // Stopping while paused must return true, and pressing Pause after the stop must
                // not throw, since any exception fails the test.
                Assert.True(d.stopDecoding());
                ((Button)d.Controls["btnPause"]).PerformClick();
            }
        }

        [Fact]
        public void UdpInterruptStopsLoadingAndDecoding()
        {
            VEMpeg4DecoderCtrl d = Decoder();
            // Setting the interrupt state to 1 from the OnFileParsed handler makes that same
            // loadFile return false. The handler is then removed and the state reset to 0, so the
            // next load succeeds.
            d.OnFileParsed += (s, e) => d.setUDPInterruptState(1);
            Assert.False(d.loadFile(nvr.Url, 352, 240));
            d.clearFileParsedEventHandlers();
            d.setUDPInterruptState(0);
            Assert.True(d.loadFile(nvr.Url, 352, 240));
            d.startDecoding(nvr.Url);
            Assert.True(RtspNvr.WaitFor(() => d.DecodedFrameCtr > 0));
            // Setting state 1 during live decoding must end the decoder within 3 s.
            d.setUDPInterruptState(1);
            Assert.True(RtspNvr.WaitFor(() => d.DecodingDone, 3000));
            d.stopDecoding();
        }

        [Fact]
        public void LogDebugInfoComesFromAppConfig()
        {
            foreach (string value in new[] { "True", "no" })
            {
                string config = Path.GetTempFileName();
                File.WriteAllText(config, "<configuration><appSettings><add key=\"LogDebugInfo\" value=\"" + value +
                    "\"/></appSettings></configuration>");
                // Each value runs in a new AppDomain whose configuration file holds only
                // LogDebugInfo, because the setting is read from the domain's app config. Static
                // fields belong to their own AppDomain, so the result is passed back through
                // SetData and GetData. "True" must give true and "no" must give false.
                AppDomain domain = AppDomain.CreateDomain("logDebugInfo", null, new AppDomainSetup
                {
                    ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
                    ConfigurationFile = config
                });
                domain.DoCallBack(ReadLogDebugInfo);
                Assert.Equal(value == "True", (bool)domain.GetData("LOG_DEBUG_INFO"));
                AppDomain.Unload(domain);
            }
        }

        private static void ReadLogDebugInfo()
        {
            // Runs inside the new domain: setLogDebugInfo reads the setting from that domain's
            // configuration, and the static flag is stored as domain data for the caller.
            VEMpeg4DecoderCtrl.setLogDebugInfo();
            AppDomain.CurrentDomain.SetData("LOG_DEBUG_INFO", VEMpeg4DecoderCtrl.LOG_DEBUG_INFO);
        }
    }
}
