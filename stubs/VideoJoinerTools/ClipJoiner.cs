// VideoJoinerTools: a stand-in for the external clip joiners that 056's VideoJoinerUsrCtrl runs from the program
// folder, MP4Box.exe (H.264 clips) and Mbxacc.exe (ACC clips); both are built from this file. It takes the
// command line 056 writes, `-add <clip> -cat <clip> ... -new <file>`, and joins the clips for real through
// Debian's ffmpeg (concat demuxer, streams copied). It prints one "Appending file" line for each clip after the
// first once ffmpeg has read it, "Saving file" before writing the output, and a line with "Error" on a failure.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace VideoJoinerTools
{
    public static class ClipJoiner
    {
        public static int Main(string[] args)
        {
            var clips = new List<string>();
            string output = null;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                if (args[i] == "-add" || args[i] == "-cat") clips.Add(args[i + 1]);
                else if (args[i] == "-new") output = args[i + 1];
            }
            if (clips.Count == 0 || output == null)
            {
                Console.WriteLine("Error: usage: -add <clip> [-cat <clip> ...] -new <file>");
                return 1;
            }
            for (int i = 0; i < clips.Count; i++)
            {
                string error = Ffmpeg("-i " + Quote(clips[i]) + " -map 0:v:0 -c copy -f null -");
                if (error != null)
                {
                    Console.WriteLine("Error appending file " + clips[i] + ": " + error);
                    return 1;
                }
                if (i > 0) Console.WriteLine("Appending file " + clips[i]);
            }
            Console.WriteLine("Saving file " + output);
            string list = Path.GetTempFileName();
            try
            {
                File.WriteAllLines(list, clips.Select(c => "file '" + Path.GetFullPath(c).Replace("'", @"'\''") + "'"));
                string error = Ffmpeg("-y -f concat -safe 0 -i " + Quote(list) + " -map 0 -c copy -f mp4 " + Quote(output));
                if (error != null)
                {
                    Console.WriteLine("Error saving file " + output + ": " + error);
                    return 1;
                }
            }
            finally
            {
                File.Delete(list);
            }
            return 0;
        }

        private static string Quote(string s) => "\"" + s.Replace("\"", "\\\"") + "\"";

        /// <summary>Runs ffmpeg; returns null on success, else its error text.</summary>
        private static string Ffmpeg(string arguments)
        {
            var info = new ProcessStartInfo("ffmpeg", "-nostdin -v error " + arguments)
            {
                UseShellExecute = false,
                RedirectStandardError = true,
                RedirectStandardOutput = true
            };
            using (Process p = Process.Start(info))
            {
                p.StandardOutput.ReadToEndAsync();
                string err = p.StandardError.ReadToEnd().Trim();
                p.WaitForExit();
                return p.ExitCode == 0 ? null : "ffmpeg exit code " + p.ExitCode + " " + err.Replace(Environment.NewLine, " ");
            }
        }
    }
}
