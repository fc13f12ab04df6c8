/*
 * Tests the download classes against an NvrServer that each test instance starts and Dispose
 * stops, with a GUID-named output directory deleted afterwards. ZExportControl is laid out with
 * slots, each set up with a camera, codec and time range, and each export reports completion with
 * its slot, address and camera. MivibexRecorder is driven directly to stop after its first file,
 * resume and finish. A refused login raises the error without a completion. File names and folders
 * are checked against the per-minute layout that the exports write.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using com.mivibex.Download;
using NvrStandIn;
using Xunit;
using static PelneMex.CommonLib;

namespace CSharp.Tests
{
    /// <summary>048 MivibexRecorder and 058 ZExportControl against the stand-in NVR.</summary>
    public class RecorderTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new class instance for each test, so each test gets its own NVR on a free
        /// port.
        /// </summary>
        private readonly NvrServer nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw").Start();
        private readonly string dir = Path.Combine(Path.GetTempPath(), "recorder-" + Guid.NewGuid().ToString("N"));
        /// <summary>A whole minute two minutes ago: recorded, and the range can cross into the next minute.</summary>
        private readonly DateTime minute = new DateTime(DateTime.Now.Ticks / TimeSpan.TicksPerMinute * TimeSpan.TicksPerMinute).AddMinutes(-2);

        public void Dispose()
        {
            nvr.Stop();
            // Some tests never create the directory, so it is deleted only if it exists.
            if (Directory.Exists(dir)) Directory.Delete(dir, true);
        }

        private static void Range(ZExportControl.ZExportControl ctl, short slot, DateTime start, DateTime end)
        {
            ctl.setLocalRecordingDates(slot, start, end, start.Hour, start.Minute, start.Second, end.Hour, end.Minute, end.Second);
        }

        [Fact]
        public void OneSlotExportsATimeRangeAsAClipAMinute()
        {
            using (var ctl = new ZExportControl.ZExportControl())
            {
                ctl.createLayout(1, true);
                ctl.recordingInit(0, nvr.Address, "1", "NVR", "", "Camera 2", "", "StandIn", dir, "admin", "pw", VideoCodec.MPEG, false);
                // From :57 to next minute's :02 crosses a minute, so two clips are expected, one
                // from :57 and one from :00.
                Range(ctl, 0, minute.AddSeconds(57), minute.AddMinutes(1).AddSeconds(2));
                var done = new ManualResetEvent(false);
                string completed = null;
                // The event arguments are slot, NVR address and camera id, joined for the assert.
                ctl.camControlDownloadComplete += (slot, ip, cam) => { completed = slot + " " + ip + " " + cam; done.Set(); };
                ctl.startExport(0);
                Assert.True(done.WaitOne(60000));
                Assert.Equal("0 " + nvr.Address + " 1", completed);
                string[] clips = Directory.GetFiles(dir, "*.mp4", SearchOption.AllDirectories).OrderBy(f => f).ToArray();
                // Each clip lies under cam1/yyyy/MM/dd/HH/mm and is named m1 plus its start time.
                Assert.Equal(new[] { minute.AddSeconds(57), minute.AddMinutes(1) }.Select(t => Path.Combine(dir, "cam1",
                    t.ToString("yyyy"), t.ToString("MM"), t.ToString("dd"), t.ToString("HH"), t.ToString("mm"), "m1" + t.ToString("-yyyy-MM-dd-HH_mm_ss") + ".mp4")), clips);
                // Bytes 4 to 7 of an MP4 file hold its first box type, ftyp.
                Assert.All(clips, c => Assert.Equal("ftyp", System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(c), 4, 4)));
            }
        }

        [Fact]
        public void SeveralSlotsExportEachCameraByItsCodecOverHttp()
        {
            using (var ctl = new ZExportControl.ZExportControl())
            {
                ctl.createLayout(2, true);
                ctl.recordingInit(0, nvr.Address, "0", "NVR", "", "Camera 1", "", "StandIn", dir, "admin", "pw", VideoCodec.MJPEG, true);
                ctl.recordingInit(1, nvr.Address, "1", "NVR", "", "Camera 2", "", "StandIn", dir, "admin", "pw", VideoCodec.ACC, true);
                // The NVR answers http only: the slots were set up encrypted, and the protocol sets them back.
                ctl.setPROTOCOL("http://");
                // Seconds 10 to 12 of the minute for every slot; the asserts expect per-second
                // folders for 10 and 11 only.
                ctl.setLocalRecordingDatesForAllSlots(minute, minute, minute.Hour, minute.Minute, 10, minute.Hour, minute.Minute, 12);
                int completed = 0;
                var done = new ManualResetEvent(false);
                ctl.camControlDownloadComplete += (slot, ip, cam) => { if (Interlocked.Increment(ref completed) == 2) done.Set(); };
                ctl.startExport(0);
                ctl.startExport(1);
                Assert.True(done.WaitOne(60000));
                string minuteDir = Path.Combine(minute.ToString("yyyy"), minute.ToString("MM"), minute.ToString("dd"), minute.ToString("HH"), minute.ToString("mm"));
                Assert.Equal(new[] { "10", "11" }, Directory.GetDirectories(Path.Combine(dir, "cam0", minuteDir)).Select(Path.GetFileName).OrderBy(d => d));
                // The MJPEG camera writes one .jpg for each frame of second 10, so the count
                // equals its frame rate.
                Assert.Equal(nvr.Camera(0).FrameRate, Directory.GetFiles(Path.Combine(dir, "cam0", minuteDir, "10"), "*.jpg").Length);
                // The ACC camera writes a single a1-prefixed .mp4 that starts at second 10.
                Assert.Equal(new[] { "a1" + minute.AddSeconds(10).ToString("-yyyy-MM-dd-HH_mm_ss") + ".mp4" },
                    Directory.GetFiles(Path.Combine(dir, "cam1", minuteDir)).Select(Path.GetFileName));
            }
        }

        [Fact]
        public void StoppedDownloadResumesFromTheFirstMinuteNotOnDisk()
        {
            using (var rec = new MivibexRecorder { ViewFR = 2 })
            {
                rec.recordingInit(nvr.Address, "1", "NVR", "", "Camera 2", "", "StandIn", dir, "admin", "pw", VideoCodec.MPEG);
                // From :50 to :05 two minutes later spans three minutes, so three files in all.
                rec.setLocalRecordingDates(minute, minute, minute.Hour, minute.Minute, 50, minute.AddMinutes(2).Hour, minute.AddMinutes(2).Minute, 5);
                var files = new System.Collections.Generic.List<string>();
                bool complete = false;
                var done = new ManualResetEvent(false);
                // Stops as soon as the first file lands on disk, partway through the range.
                rec.OnFileDownloadedToDisk += (s, path) => { files.Add(path); if (files.Count == 1) rec.stopExport(); };
                rec.OnDownloadComplete += (s, ip, cam) => { complete = true; done.Set(); };
                rec.startExport();
                Assert.True(SpinWait.SpinUntil(() => !rec.IsDownloading, 60000));
                // A stopped export raises no completion and leaves only the first file.
                Assert.False(complete);
                Assert.Single(files);
                rec.resumeExport();
                Assert.True(done.WaitOne(60000));
                // After resume, only the two missing minutes are added, so the first file appears
                // once.
                Assert.Equal(new[] { minute.AddSeconds(50), minute.AddMinutes(1), minute.AddMinutes(2) }
                    .Select(t => "m1" + t.ToString("-yyyy-MM-dd-HH_mm_ss") + ".mp4"), files.Select(Path.GetFileName));
                Assert.All(files, f => Assert.True(File.Exists(f)));
            }
        }

        [Fact]
        public void RefusedDownloadRaisesTheErrorAndNoCompletion()
        {
            using (var rec = new MivibexRecorder())
            {
                // The wrong password makes the NVR refuse the download.
                rec.recordingInit(nvr.Address, "1", "NVR", "", "Camera 2", "", "StandIn", dir, "admin", "wrong", VideoCodec.MPEG);
                rec.setLocalRecordingDates(minute, minute, minute.Hour, minute.Minute, 0, minute.Hour, minute.Minute, 5);
                Exception error = null;
                bool complete = false;
                rec.OnErrorOccured += (ex, msg) => error = ex;
                rec.OnDownloadComplete += (s, ip, cam) => complete = true;
                rec.startExport();
                Assert.True(SpinWait.SpinUntil(() => !rec.IsDownloading, 30000));
                // The error is a WebException whose response carries 401 Unauthorized.
                Assert.Equal(HttpStatusCode.Unauthorized, ((HttpWebResponse)Assert.IsType<WebException>(error).Response).StatusCode);
                Assert.False(complete);
                // Nothing was written: the output directory was never created.
                Assert.False(Directory.Exists(dir));
            }
        }
    }
}
