/*
 * Drives the video joiner control on a shown form with real clips that ffmpeg renders, and checks
 * each outcome through three lists filled by handlers: the centre label's successive texts, the
 * completion callbacks and the error messages. The constructor copies the joiner executables into
 * the program folder, registers the AVI exporter and subscribes the handlers before any test
 * starts a join, and Dispose removes the form, the folder and the copied tools. Each test starts a
 * join and pumps the message loop with WaitFor until the control reports an end. It then inspects
 * the output with ffprobe, which runs through the same process helper as ffmpeg.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using com.mivibex.Controls.VideoJoiner;
using PelneMex;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>VideoJoinerUsrCtrl with the stand-in joiners (MP4Box.exe, Mbxacc.exe) and AVI exporter, on clips
    /// made here with ffmpeg.</summary>
    public sealed class VideoJoinerTests : IDisposable
    {
        /// <summary>
        /// Each test instance gets its own folder, so clips named alike (a.mp4 appears in every
        /// test) never meet; the space in the folder name puts a space in every path given to the
        /// tools.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "joiner test " + Guid.NewGuid().ToString("N"));
        private readonly Form form = new Form();
        private readonly VideoJoinerUsrCtrl joiner;
        /// <summary>
        /// Every text the centre label takes, in order; tests read the last entry as the control's
        /// final state and join all entries into the failure message.
        /// </summary>
        private readonly List<string> labels = new List<string>();
        private readonly List<string> completed = new List<string>();
        private readonly List<string> errors = new List<string>();

        /// <summary>The control runs the joiners from the program's folder: under the test host that is the host's.</summary>
        private static readonly string[] Tools = { "MP4Box.exe", "Mbxacc.exe" };

        public VideoJoinerTests()
        {
            Directory.CreateDirectory(dir);
            foreach (string tool in Tools)
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, tool), Path.Combine(Application.StartupPath, tool), true);
            VideoJoinerTools.AviExport.Register();
            joiner = new VideoJoinerUsrCtrl();
            form.Controls.Add(joiner);
            form.Show();
            // The handler is on the label itself, so intermediate progress texts are kept even
            // though each one replaces the last on screen.
            joiner.Controls["lblCenterTxt"].TextChanged += (s, e) => labels.Add(((Control)s).Text);
            joiner.OnProcessComplete += f => completed.Add(f);
            joiner.OnErrorOccured += (ex, msg) => errors.Add(msg);
        }

        public void Dispose()
        {
            // The form goes first so the control is torn down before its folder and tools are
            // deleted.
            form.Dispose();
            Directory.Delete(dir, true);
            foreach (string tool in Tools) File.Delete(Path.Combine(Application.StartupPath, tool));
        }

        /// <summary>A one-second 64x48 test-pattern clip in MP4 with the given ffmpeg video encoder.</summary>
        private string Clip(string name, string encoder, int pattern)
        {
            string path = Path.Combine(dir, name);
            // The decimals value changes the timestamp overlay of the test pattern, so each
            // pattern number gives a different clip; 10 frames per second for one second gives 10
            // frames, and the output path is quoted because the folder name has a space.
            Ffmpeg("-f lavfi -i testsrc=size=64x48:rate=10:duration=1:decimals=" + pattern + " -c:v " + encoder + " -pix_fmt yuv420p \"" + path + "\"");
            return path;
        }

        private static string Ffmpeg(string args, string program = "ffmpeg")
        {
            // "-v error" is put before every argument list so only errors are printed; stdout is
            // redirected for the result, while stderr is left on the console.
            var info = new ProcessStartInfo(program, "-v error " + args) { UseShellExecute = false, RedirectStandardOutput = true };
            using (Process p = Process.Start(info))
            {
                // Stdout is read to its end before WaitForExit, so a full pipe cannot stall the
                // child while the test waits for it.
                string output = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                Assert.Equal(0, p.ExitCode);
                return output.Trim();
            }
        }

        /// <summary>
        /// nw=1:nk=1 drops the section wrappers and keys, leaving only the value, e.g. the duration
        /// as a plain number that the tests parse with the invariant culture.
        /// </summary>
        private static string Probe(string path, string entry) =>
            Ffmpeg("-show_entries " + entry + " -of default=nw=1:nk=1 \"" + path + "\"", "ffprobe");

        /// <summary>
        /// Returns false on timeout instead of asserting, so the caller can attach the label
        /// history; pumping with DoEvents lets the control's UI-thread label updates and callbacks
        /// run while the test thread waits.
        /// </summary>
        private static bool WaitFor(Func<bool> condition, int ms = 30000)
        {
            Stopwatch sw = Stopwatch.StartNew();
            while (!condition())
            {
                if (sw.ElapsedMilliseconds > ms) return false;
                Application.DoEvents();
                Thread.Sleep(10);
            }
            return true;
        }

        [Fact]
        public void JoinsH264ClipsWithProgressAndCompletion()
        {
            // Three one-second clips, one with a space in its name, so the joined file should last
            // about 3 seconds.
            string[] clips = { Clip("a.mp4", "libx264", 0), Clip("b b.mp4", "libx264", 1), Clip("c.mp4", "libx264", 2) };
            string dest = Path.Combine(dir, "joined.mp4");
            joiner.StartCombiningMpeg4ACC(clips, dest, CommonLib.VideoCodec.H264);
            Assert.True(WaitFor(() => completed.Count > 0), string.Join(" | ", labels));
            Assert.Equal("\"" + dest + "\"", completed[0]);
            Assert.False(joiner.IsConverting);
            Assert.Contains("Combining clips, please wait..Processed 67 % ", labels);
            Assert.Equal("Processed 100 % ", labels[labels.Count - 1]);
            // Precision 1 compares to one decimal place, so small container rounding of the
            // 3-second total still passes.
            Assert.Equal(3.0, double.Parse(Probe(dest, "format=duration"), CultureInfo.InvariantCulture), 1);
            // testsrc makes no audio, so the single stream gives the one codec name that is
            // compared.
            Assert.Equal("h264", Probe(dest, "stream=codec_name"));
        }

        [Fact]
        public void JoinsAccClipsAndExportsThemToAvi()
        {
            // The ACC path is fed clips that use ffmpeg's mpeg4 encoder rather than libx264.
            string[] clips = { Clip("a.mp4", "mpeg4", 0), Clip("b.mp4", "mpeg4", 1) };
            string dest = Path.Combine(dir, "joined.mp4");
            joiner.StartCombiningMpeg4ACC(clips, dest, CommonLib.VideoCodec.ACC);
            // The exporter's thread clears IsConverting and then waits for the UI thread to show the closing label.
            Assert.True(WaitFor(() => completed.Count > 0 && !joiner.IsConverting && !labels[labels.Count - 1].StartsWith("Exporting")), string.Join(" | ", labels));
            Assert.Equal("\"" + dest + "\"", completed[0]);
            Assert.Contains("Exporting combined clip to AVI Started", labels);
            Assert.Equal("Export to AVI Completed..100%", labels[labels.Count - 1]);
            // The AVI is expected beside the joined file, under the same name with the .avi
            // extension.
            string avi = Path.Combine(dir, "joined.avi");
            Assert.Equal("avi", Probe(avi, "format=format_name"));
            // Two one-second clips give about 2 seconds after export.
            Assert.Equal(2.0, double.Parse(Probe(avi, "format=duration"), CultureInfo.InvariantCulture), 1);
        }

        [Fact]
        public void StopEndsARunningJoin()
        {
            string first = Clip("a.mp4", "libx264", 0);
            // A FIFO as the second clip holds the joiner until the test writes to it.
            string fifo = Path.Combine(dir, "pipe.mp4");
            // mkfifo must finish before the join starts, or the joiner could find no file at that
            // path.
            Process.Start("mkfifo", "\"" + fifo + "\"").WaitForExit();
            string dest = Path.Combine(dir, "joined.mp4");
            // The FIFO sits between two copies of the real clip, so the join stops on the second
            // input.
            joiner.StartCombiningMpeg4ACC(new[] { first, fifo, first }, dest, CommonLib.VideoCodec.H264);
            // Opening the FIFO for writing returns once the joiner's ffmpeg reads it; the clip is written after the stop.
            var opened = new ManualResetEventSlim();
            var stopped = new ManualResetEventSlim();
            // Opening the FIFO for writing blocks until a reader opens it; the write waits on the
            // stopped event, so no data reaches the reader before the stop.
            var writer = new Thread(() =>
            {
                byte[] bytes = File.ReadAllBytes(first);
                try
                {
                    using (var w = new FileStream(fifo, FileMode.Open, FileAccess.Write))
                    {
                        opened.Set();
                        stopped.Wait();
                        w.Write(bytes, 0, bytes.Length);
                    }
                }
                catch (IOException) { }
            });
            writer.Start();
            Assert.True(WaitFor(() => opened.IsSet));
            joiner.StopCombiningMPEG4ACC();
            stopped.Set();
            // Joining the writer makes sure the FIFO is closed before the control's state is
            // checked.
            writer.Join();
            // A condition that is never true pumps messages for a full 1.5 seconds, giving the
            // cancelled label time to arrive; the false result is ignored.
            WaitFor(() => false, 1500);
            Assert.False(joiner.IsConverting);
            Assert.Equal("Cancelled", labels[labels.Count - 1]);
            Assert.Empty(completed);
            Assert.False(File.Exists(dest));
        }

        [Fact]
        public void AClipThatIsNoVideoEndsTheJoinWithAnError()
        {
            string bad = Path.Combine(dir, "bad.mp4");
            // A text file with an .mp4 name, so the join fails on the second input.
            File.WriteAllText(bad, "no video");
            joiner.StartCombiningMpeg4ACC(new[] { Clip("a.mp4", "libx264", 0), bad }, Path.Combine(dir, "joined.mp4"), CommonLib.VideoCodec.H264);
            Assert.True(WaitFor(() => errors.Count > 0 && !joiner.IsConverting), string.Join(" | ", labels));
            Assert.Equal("Error occured during conversion, please check error log.", errors[0]);
            Assert.StartsWith("Error occured during conversion", labels[labels.Count - 1]);
            Assert.Empty(completed);
        }
    }
}
