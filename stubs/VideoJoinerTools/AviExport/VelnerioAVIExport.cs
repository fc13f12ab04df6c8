// AviExportStandIn: a stand-in for the AVI export COM server (NVRAVIEXPORTCOMLib.VelnerioAVIExport) that 056's
// VideoJoinerUsrCtrl uses to turn a joined ACC clip into an AVI file. There is no COM under Mono: Register() adds
// an object-creation callback for the coclass to Mono's ExtensibleClassFactory table, so `new VelnerioAVIExport()`
// gets this managed class. ExportFile converts on a background thread through Debian's ffmpeg (MPEG-4 part 2
// video and PCM audio in AVI) and reports through ProcessEvent: 0 started, 2 progress (milliseconds of video done,
// of the whole) every CallbackRate seconds, then 1 completed, 3 cancelled (the partial file is removed) or
// 4 error (Data1 = ffmpeg's exit code).
using System;
using System.Collections;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using NVRAVIEXPORTCOMLib;

namespace VideoJoinerTools
{
    public class AviExport : IVelnerioAVIExport, _IVelnerioAVIExportEvents_Event
    {
        private const short Started = 0, Completed = 1, Progress = 2, Cancelled = 3, Error = 4;
        private readonly object sync = new object();
        private Process ffmpeg;
        private bool cancelled;

        public static void Register()
        {
            Hashtable callbacks = (Hashtable)typeof(ExtensibleClassFactory)
                .GetField("hashtable", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            callbacks[typeof(VelnerioAVIExportClass)] = new ObjectCreationDelegate(aggregator =>
            {
                AviExport standIn = new AviExport();
                IntPtr unknown = Marshal.GetComInterfaceForObject(standIn, typeof(IVelnerioAVIExport));
                // As in ComStandIns: Mono would free the COM wrapper when it finalizes the stand-in.
                GC.SuppressFinalize(standIn);
                return unknown;
            });
        }

        public int CallbackRate { get; set; } = 1;

        public event _IVelnerioAVIExportEvents_ProcessEventEventHandler ProcessEvent;

        public void ExportFile(string SourceFile, string DestinationFile)
        {
            lock (sync)
            {
                if (ffmpeg != null) throw new COMException("An export is running.", unchecked((int)0x80004005));
                cancelled = false;
                ffmpeg = new Process
                {
                    StartInfo = new ProcessStartInfo("ffmpeg", string.Format(CultureInfo.InvariantCulture,
                        "-nostdin -v error -y -i \"{0}\" -map 0:v:0 -map 0:a? -c:v mpeg4 -q:v 3 -c:a pcm_s16le -progress pipe:1 -stats_period {1} -f avi \"{2}\"",
                        SourceFile, Math.Max(1, CallbackRate), DestinationFile))
                    { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true }
                };
            }
            new Thread(() => Run(SourceFile, DestinationFile)) { IsBackground = true }.Start();
        }

        public void Cancel()
        {
            lock (sync)
            {
                if (ffmpeg == null) return;
                cancelled = true;
                try { ffmpeg.Kill(); } catch (InvalidOperationException) { }
            }
        }

        private void Run(string source, string destination)
        {
            Raise(Started, 0, 0);
            int total = DurationMs(source);
            int exitCode;
            try
            {
                ffmpeg.Start();
                ffmpeg.StandardError.ReadToEndAsync();
                string line;
                while ((line = ffmpeg.StandardOutput.ReadLine()) != null)
                {
                    if (line.StartsWith("out_time_us=", StringComparison.Ordinal) && long.TryParse(line.Substring(12), out long us) && us >= 0)
                        Raise(Progress, (int)Math.Min(us / 1000, total), total);
                }
                ffmpeg.WaitForExit();
                exitCode = ffmpeg.ExitCode;
            }
            catch (Exception)
            {
                exitCode = -1;
            }
            bool wasCancelled;
            lock (sync)
            {
                wasCancelled = cancelled;
                ffmpeg.Dispose();
                ffmpeg = null;
            }
            if ((wasCancelled || exitCode != 0) && File.Exists(destination)) File.Delete(destination);
            if (wasCancelled) Raise(Cancelled, 0, 0);
            else if (exitCode != 0) Raise(Error, exitCode, 0);
            else Raise(Completed, total, total);
        }

        private void Raise(short msg, int data1, int data2)
        {
            ProcessEvent?.Invoke(msg, data1, data2);
        }

        /// <summary>The source's duration from ffprobe, 0 when it can't be read.</summary>
        private static int DurationMs(string source)
        {
            var info = new ProcessStartInfo("ffprobe", "-v error -show_entries format=duration -of default=nw=1:nk=1 \"" + source + "\"")
            { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
            using (Process p = Process.Start(info))
            {
                p.StandardError.ReadToEndAsync();
                string text = p.StandardOutput.ReadToEnd().Trim();
                p.WaitForExit();
                return double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out double s) ? (int)(s * 1000) : 0;
            }
        }
    }
}
