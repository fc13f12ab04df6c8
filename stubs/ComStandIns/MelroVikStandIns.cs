// ComStandIns: stand-in for the VDB stream reader COM server (the MelroVik type library). It reads an export
// in a plain text format of the stand-in's own (not the NVR's real export format), one record a line:
//   VELNERIO EXPORT                         first line; ImgVerify checks for "VELNERIO"
//   SITE <site name>
//   TIMEZONE <minutes east of UTC>
//   STREAM <VIDEO|AUDIO|TEXT> <number> <name>
//   FRAME <yyyy-MM-ddTHH:mm:ss.ff, UTC> <K for a key frame, - for another>   frames of the last STREAM
// Every answer is computed from the file that OpenFromFile read. Failures throw COMException (E_FAIL).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using MelroVik;
using ValroRix;

namespace ComStandIns
{
    public class VDBStreamInfo : IVelnerioVDBStreamInfo
    {
        public short Stream { get; set; }
        public int StartDateTime { get; set; }
        public int EndDateTime { get; set; }
        public int StreamType { get; set; }
    }

    public class VDBStreamReader : IVelnerioVDBStreamImp
    {
        private const int E_FAIL = unchecked((int)0x80004005);
        private static readonly string[] TypeNames = { "VIDEO", "AUDIO", "TEXT" };

        private class Frame { public int Time; public short Hundredths; public bool Key; }
        private class Stream { public int Type; public short Number; public string Name; public List<Frame> Frames = new List<Frame>(); }

        private string siteName;
        private int timeZone;
        private List<Stream> streams;

        public int IsOpen => streams != null ? 1 : 0;

        public void OpenFromFile(string bstrFileName)
        {
            var read = new List<Stream>();
            string site = null;
            int zone = 0;
            try
            {
                string[] lines = File.ReadAllLines(bstrFileName);
                if (!lines[0].Contains("VELNERIO")) throw Fail("not an export: " + bstrFileName);
                foreach (string line in lines.Skip(1).Where(l => l.Trim().Length > 0))
                {
                    string[] f = line.Trim().Split(new[] { ' ' }, 4, StringSplitOptions.RemoveEmptyEntries);
                    switch (f[0])
                    {
                        case "SITE": site = line.Trim().Substring(5).Trim(); break;
                        case "TIMEZONE": zone = int.Parse(f[1], CultureInfo.InvariantCulture); break;
                        case "STREAM":
                            int type = Array.IndexOf(TypeNames, f[1]);
                            if (type < 0) throw Fail("unknown stream type " + f[1]);
                            read.Add(new Stream { Type = type, Number = short.Parse(f[2], CultureInfo.InvariantCulture), Name = f.Length > 3 ? f[3] : "" });
                            break;
                        case "FRAME":
                            DateTime t = DateTime.ParseExact(f[1], "yyyy-MM-ddTHH:mm:ss.ff", CultureInfo.InvariantCulture);
                            read.Last().Frames.Add(new Frame
                            {
                                Time = (int)(t - new DateTime(1970, 1, 1)).TotalSeconds,
                                Hundredths = (short)(t.Millisecond / 10),
                                Key = f[2] == "K"
                            });
                            break;
                        default: throw Fail("unknown record " + f[0]);
                    }
                }
            }
            catch (Exception e) when (!(e is COMException))
            {
                throw Fail(e.Message);
            }
            siteName = site;
            timeZone = zone;
            streams = read;
        }

        public void Close() { streams = null; }

        public int GetNumStreams(int lStreamType) => Opened().Count(s => s.Type == lStreamType);

        public void GetSiteName(ref string pbstrSiteName) { Opened(); pbstrSiteName = siteName; }

        public void GetStreamInfo(int lIndex, int lStreamType, object pStreamInfo)
        {
            Stream s = Opened().Where(x => x.Type == lStreamType).ElementAtOrDefault(lIndex);
            if (s == null || s.Frames.Count == 0) throw Fail("no stream " + lIndex);
            var info = (VDBStreamInfo)pStreamInfo;
            info.Stream = s.Number;
            info.StreamType = s.Type;
            info.StartDateTime = s.Frames.First().Time;
            info.EndDateTime = s.Frames.Last().Time;
        }

        public void GetName(int lStream, int lStreamType, ref string pbstrName) { pbstrName = Find(lStreamType, lStream).Name; }

        public void GetFirstPos(object pPos)
        {
            Stream s = At(pPos, out _);
            if (s.Frames.Count == 0) throw Fail("empty stream");
            MoveTo(pPos, s, 0);
        }

        public void FindFirstKeyPos(object pPos)
        {
            Stream s = At(pPos, out int frame);
            int key = s.Frames.FindIndex(frame, f => f.Key);
            if (key < 0) throw Fail("no key frame");
            MoveTo(pPos, s, key);
        }

        /// <summary>Sets pNextPos to the first key frame after pPos; with none left, to pPos itself.</summary>
        public void FindNextKeyPos(object pPos, object pNextPos)
        {
            Stream s = At(pPos, out int frame);
            int key = frame + 1 < s.Frames.Count ? s.Frames.FindIndex(frame + 1, f => f.Key) : -1;
            MoveTo(pNextPos, s, key < 0 ? frame : key);
        }

        public void FindLastKeyPos(object pPos)
        {
            Stream s = At(pPos, out _);
            int key = s.Frames.FindLastIndex(f => f.Key);
            if (key < 0) throw Fail("no key frame");
            MoveTo(pPos, s, key);
        }

        /// <summary>Moves to the next frame; on the last frame the position stays.</summary>
        public void IncrementPos(object pPos)
        {
            Stream s = At(pPos, out int frame);
            MoveTo(pPos, s, Math.Min(frame + 1, s.Frames.Count - 1));
        }

        public void GetInfo(object pPos, object pInfo)
        {
            Stream s = At(pPos, out int frame);
            Frame f = s.Frames[frame];
            if (pInfo is IVelnerioVDBImageInfo image)
                image.SetInfo((short)(s.Number + 1), 0, f.Time, f.Hundredths, timeZone, (short)(f.Key ? 1 : 0));
            else if (pInfo is IVelnerioVDBAudioInfo audio)
                audio.SetTo(new VDBAudioInfo(f.Hundredths));
            else if (pInfo is IVelnerioVDBTextInfo text)
                text.SetTo(new VDBTextInfo(f.Hundredths));
            else
                throw Fail("unknown info object");
        }

        /// <summary>Counts the frames of the masked streams of a type from the start to the end position.</summary>
        public int CountFramesForStreams(int lStreamType, int lStreamMask, object pStartPos, object pEndPos)
        {
            long from = Stamp(pStartPos), to = Stamp(pEndPos);
            return Opened().Where(s => s.Type == lStreamType && s.Number < 32 && (lStreamMask & (1 << s.Number)) != 0)
                .Sum(s => s.Frames.Count(f => f.Time * 100L + f.Hundredths >= from && f.Time * 100L + f.Hundredths <= to));
        }

        private long Stamp(object pos)
        {
            Frame f = At(pos, out int frame).Frames[frame];
            return f.Time * 100L + f.Hundredths;
        }

        private List<Stream> Opened() => streams ?? throw Fail("no export is open");

        private Stream Find(int type, int number) =>
            Opened().FirstOrDefault(s => s.Type == type && s.Number == number) ?? throw Fail("no stream " + number);

        private Stream At(object pos, out int frame)
        {
            ((IVelnerioVDBPosition)pos).GetPosition(out _, out int type, out int number, out _, out frame);
            Stream s = Find(type, number);
            if (frame < 0 || (frame >= s.Frames.Count && s.Frames.Count > 0)) throw Fail("no frame " + frame);
            return s;
        }

        private static void MoveTo(object pos, Stream s, int frame)
        {
            var p = (IVelnerioVDBPosition)pos;
            p.GetPosition(out int site, out _, out _, out _, out _);
            p.SetPosition(site, s.Type, s.Number, s.Frames[frame].Time, frame);
        }

        private static COMException Fail(string message) => new COMException(message, E_FAIL);
    }
}
