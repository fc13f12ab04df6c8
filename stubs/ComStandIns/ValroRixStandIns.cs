// ComStandIns: stand-ins for the VelnerioCommon (ValroRix) value objects that the VDB stream reader fills
// and ImgVerify reads: a stream position, the image/audio/text frame infos, and the remote date/time
// formatter. Only the members that are called do work; the others throw NotImplementedException.
using System;
using System.Globalization;
using ValroRix;

namespace ComStandIns
{
    /// <summary>A position in an export: stream type, stream number, the frame's time and its index.</summary>
    public class VDBPosition : IVelnerioVDBPosition
    {
        private int site, streamType, stream, dateTime, frame;

        public void SetPosition(int lSite, int lStreamType, int lStream, int lDateTime, int lFrame)
        {
            site = lSite; streamType = lStreamType; stream = lStream; dateTime = lDateTime; frame = lFrame;
        }

        public void GetPosition(out int plSite, out int plStreamType, out int plStream, out int plDateTime, out int plFrame)
        {
            plSite = site; plStreamType = streamType; plStream = stream; plDateTime = dateTime; plFrame = frame;
        }

        public void SetTo(object pdbPosition)
        {
            ((IVelnerioVDBPosition)pdbPosition).GetPosition(out site, out streamType, out stream, out dateTime, out frame);
        }

        public int IsEqualTo(object pdbPosition) => throw new NotImplementedException();
        public int IsGreaterThan(object pdbPosition) => throw new NotImplementedException();
        public int IsLessThan(object pdbPosition) => throw new NotImplementedException();
        public void Invalidate() => throw new NotImplementedException();
    }

    public class VDBImageInfo : IVelnerioVDBImageInfo
    {
        private short camera, hundredths, keyImage;
        private int alarm, dateTime, tzOffset;

        public void SetInfo(short sCamera, int lAlarm, int lDateTime, short sHundredths, int lTZOffset, short sKeyImage)
        {
            camera = sCamera; alarm = lAlarm; dateTime = lDateTime; hundredths = sHundredths; tzOffset = lTZOffset; keyImage = sKeyImage;
        }

        public void GetInfo(out short psCamera, out int plAlarm, out int plDateTime, out short psHundredths, out int plTZOffset, out short psKeyImage)
        {
            psCamera = camera; plAlarm = alarm; plDateTime = dateTime; psHundredths = hundredths; plTZOffset = tzOffset; psKeyImage = keyImage;
        }

        public void SetTo(object pInfo) => throw new NotImplementedException();
        public int IsEqualTo(object pInfo) => throw new NotImplementedException();
        public void put_ROI(int x1, int y1, int x2, int y2) => throw new NotImplementedException();
        public void get_ROI(out int x1, out int y1, out int x2, out int y2) => throw new NotImplementedException();
    }

    /// <summary>An audio frame's info; the reader hands it over through SetTo from an info it made.</summary>
    public class VDBAudioInfo : IVelnerioVDBAudioInfo
    {
        public VDBAudioInfo(short hundredths = 0) { Hundredths = hundredths; }
        public short Hundredths { get; private set; }
        public void SetTo(object pInfo) { Hundredths = ((IVelnerioVDBAudioInfo)pInfo).Hundredths; }
    }

    /// <summary>A text frame's info; the reader hands it over through SetTo from an info it made.</summary>
    public class VDBTextInfo : IVelnerioVDBTextInfo
    {
        public VDBTextInfo(short hundredths = 0) { Hundredths = hundredths; }
        public short Hundredths { get; private set; }
        public void SetTo(object pInfo) { Hundredths = ((IVelnerioVDBTextInfo)pInfo).Hundredths; }
    }

    /// <summary>
    /// Formats an NVR time: seconds since 1970-01-01 UTC (the high bit is a flag and is stripped), shifted by
    /// the time zone offset in minutes east of UTC; an offset with the high bit set means no known zone, and
    /// the time is shown as it is.
    /// </summary>
    public class VelnerioDateTime : IVelnerioDateTime
    {
        public void FormatRemote24HourDateTime(int lTime, int lTimezone, out string bstrDateTime)
        {
            DateTime time = new DateTime(1970, 1, 1).AddSeconds(lTime & 0x7fffffff).AddMinutes(lTimezone < 0 ? 0 : lTimezone);
            bstrDateTime = time.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
        }

        public void GetMaxTime(out int lDateTime) => throw new NotImplementedException();
        public void GetMinTime(out int lDateTime) => throw new NotImplementedException();
        public void FormatLocal24HourDateTime(out string bstrDateTime) => throw new NotImplementedException();
        public void FormatLocal24HourTime(out string bstrTime) => throw new NotImplementedException();
        public void FormatLocal(ref string bstrFormat, out string bstrDateTime) => throw new NotImplementedException();
        public void SetToCurrentLocal() => throw new NotImplementedException();
        public void SetToCurrentUTC() => throw new NotImplementedException();
        public void FormatRemote24HourTime(int lTime, int lTimezone, out string bstrDateTime) => throw new NotImplementedException();
        public void FormatRemote(int lTime, int lTimezone, ref string bstrFormat, out string bstrDateTime) => throw new NotImplementedException();
        public void GetZoneDeltaTime(int lTime, out int lTimeDelta) => throw new NotImplementedException();
        public void ConvertLocalToGmt(out int lDateTime) => throw new NotImplementedException();
        public void Reset() => throw new NotImplementedException();
        public void ConvertGmtToLocal(out int lDateTime) => throw new NotImplementedException();
        public void ConvertGMTToTZ(int lTime, int lTimezone, out int lDateTime) => throw new NotImplementedException();
        public void GetTime(out int lDateTime) => throw new NotImplementedException();
        public void SetDateTime(int nYear, int nMonth, int nDay, int nHour, int nMin, int nSec, int nDST) => throw new NotImplementedException();
    }
}
