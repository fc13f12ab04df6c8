/*
 * Downloads one camera's recording over a time range a minute per request on a background thread,
 * and writes each minute either as a single clip file or as JPEG frames in one folder per second,
 * chosen by the response's content type. startExport resets the position to the range start before
 * starting the thread, while resumeExport starts from the stored position, which downloadThread
 * advances only after a minute is fully written. stopLocalThread sets a volatile flag and aborts
 * the request in flight. The blocked read then throws, and the thread ends without reporting an
 * error. Status text and progress reach the UI through setStatus, which posts to the control's
 * thread.
 */
using System;
using System.Drawing;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace com.mivibex.Download
{
    /// <summary>
    /// Downloads one camera's recording for a time range from the NVR (/vz-cgi/downloadRecording, one
    /// request a minute) and writes it under the export folder by codec: an MPEG-4 or ACC clip a minute as
    /// cam&lt;camIndex&gt;/yyyy/MM/dd/HH/mm/&lt;m|a&gt;&lt;camIndex&gt;-yyyy-MM-dd-HH_mm_ss.mp4, MJPEG frames as cam&lt;camIndex&gt;/yyyy/MM/dd/HH/mm/ss/&lt;n&gt;.jpg.
    /// The download runs on its own thread; stopExport aborts the request under way and ends it, resumeExport
    /// goes on from the first minute not yet on disk.
    /// </summary>
    public class MivibexRecorder : UserControl
    {
        public delegate void FinDispSecHandler(object sender, bool value);
        public delegate void DownloadCompleteHandler(object sender, string vzIP, string camIndex);
        public delegate void FileDownloadedToDiskHandlerDelegate(object sender, string fullFilePath);
        public delegate void ErrorOccuredHandler(Exception ex, string msg);

        /// <summary>
        /// All four events are raised on the download thread, so a handler that touches controls
        /// runs off the UI thread.
        /// </summary>
        public event FinDispSecHandler FinDisplayingSec;
        public event DownloadCompleteHandler OnDownloadComplete;
        public event FileDownloadedToDiskHandlerDelegate OnFileDownloadedToDisk;
        public event ErrorOccuredHandler OnErrorOccured;

        private readonly Panel pnlExport = new Panel();
        private readonly Panel pnlSubExport = new Panel();
        private readonly Label lblCamera = new Label();
        private readonly Button btnExport = new Button();
        private readonly Button btnStop = new Button();
        private readonly ProgressBar progress = new ProgressBar();
        private readonly ComboBox cmbConversion = new ComboBox();
        private readonly Label lblStatus = new Label();

        /// <summary>
        /// Only decides the clip file's prefix, "a" for ACC and "m" for anything else; the bytes
        /// written are whatever the NVR sends.
        /// </summary>
        private PelneMex.CommonLib.VideoCodec codec = PelneMex.CommonLib.VideoCodec.MPEG;
        private string exportDir;
        private DateTime startTime, endTime, position;
        private Thread worker;
        /// <summary>
        /// Volatile so the worker sees a stop set from the UI thread without locking.
        /// </summary>
        private volatile bool stopRequested;
        /// <summary>
        /// Kept so stopLocalThread can abort the request from another thread; downloadThread clears
        /// it in its finally block.
        /// </summary>
        private HttpWebRequest request;
        private short theme;

        public MivibexRecorder()
        {
            pnlExport.Dock = DockStyle.Top;
            pnlExport.Height = 28;
            lblCamera.SetBounds(4, 6, 160, 18);
            btnExport.Text = "Export";
            btnExport.SetBounds(168, 2, 70, 24);
            btnExport.Click += (s, e) => startExport();
            btnStop.Text = "Stop";
            btnStop.SetBounds(242, 2, 70, 24);
            btnStop.Click += (s, e) => stopExport();
            pnlExport.Controls.AddRange(new Control[] { lblCamera, btnExport, btnStop });
            pnlSubExport.Dock = DockStyle.Top;
            pnlSubExport.Height = 26;
            progress.SetBounds(4, 3, 160, 20);
            cmbConversion.DropDownStyle = ComboBoxStyle.DropDownList;
            // The combo holds the enum values themselves, so SelectedItem casts straight back to a
            // VideoCodec.
            cmbConversion.Items.AddRange(new object[] { PelneMex.CommonLib.VideoCodec.MPEG, PelneMex.CommonLib.VideoCodec.ACC, PelneMex.CommonLib.VideoCodec.MJPEG });
            cmbConversion.SetBounds(168, 2, 144, 22);
            cmbConversion.SelectedIndexChanged += (s, e) => { if (cmbConversion.SelectedItem != null) codec = (PelneMex.CommonLib.VideoCodec)cmbConversion.SelectedItem; };
            pnlSubExport.Controls.AddRange(new Control[] { progress, cmbConversion });
            lblStatus.Dock = DockStyle.Bottom;
            lblStatus.Height = 18;
            Controls.AddRange(new Control[] { lblStatus, pnlSubExport, pnlExport });
            MouseEnter += (s, e) => { if (EXPORT_PANEL_HOVER) pnlExport.Visible = true; };
            // WinForms raises MouseLeave when the pointer moves onto a child control too; the
            // bounds check keeps the panel shown in that case.
            MouseLeave += (s, e) => { if (EXPORT_PANEL_HOVER && !ClientRectangle.Contains(PointToClient(Cursor.Position))) pnlExport.Visible = false; };
        }

        public string ZerverIP { get; set; }
        public bool Encrypted { get; set; }
        public string CameraName { get { return lblCamera.Text; } set { lblCamera.Text = value; } }
        public string CameraBrand { get; set; }
        public int CamIndex { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        /// <summary>Frames a second asked of the NVR; 0 takes the camera's own rate.</summary>
        public int ViewFR { get; set; }
        /// <summary>The recorded time downloaded last.</summary>
        public DateTime CURR_DISP_TIME { get; set; }
        /// <summary>Set when a minute is on disk (FinDisplayingSec); the host clears it.</summary>
        public bool FIN_DISP_SEC { get; set; }
        public bool FOR_EXPORT_ONLY { get; set; }
        public bool EXPORT_PANEL_HOVER { get; set; }
        public bool SHOWPBCTRLS { get; set; }
        public bool SELECTED { get; set; }
        public bool ClickEnabled { get; set; }
        public bool ADD_OVERLAY_TEXT { get; set; }
        public bool MegaPixelCamera { get; set; }
        /// <summary>
        /// Reads worker once into a local, so a concurrent start cannot swap it between the null
        /// check and IsAlive.
        /// </summary>
        public bool IsDownloading { get { Thread t = worker; return t != null && t.IsAlive; } }

        public bool CONVERSION_CTRLS_VISIBLE
        {
            get { return cmbConversion.Visible; }
            set { cmbConversion.Visible = value; }
        }

        public BorderStyle StatusLblBorderStyle
        {
            get { return lblStatus.BorderStyle; }
            set { lblStatus.BorderStyle = value; }
        }

        public Color StatusLblBackColor
        {
            get { return lblStatus.BackColor; }
            set { lblStatus.BackColor = value; }
        }

        /// <summary>0 none, 1 steel gray, 2 aqua blue (058's UITheme).</summary>
        public short THEME
        {
            get { return theme; }
            set
            {
                theme = value;
                // For example, 1 gives Gray and 2 gives RGB 192,192,255; 0 and any other value
                // give the system control colour.
                BackColor = value == 1 ? Color.Gray : value == 2 ? Color.FromArgb(192, 192, 255) : SystemColors.Control;
            }
        }

        public void recordingInit(string vzIPAddr, string camIndex, string vzName, string vzMacAddr, string camName, string camMacAddr,
            string camCompanyName, string folderDir, string usrName, string passwd, PelneMex.CommonLib.VideoCodec recordingCodecType)
        {
            ZerverIP = vzIPAddr;
            // camIndex must be a decimal integer string, or int.Parse throws before the remaining
            // fields are set.
            CamIndex = int.Parse(camIndex);
            CameraName = camName;
            CameraBrand = camCompanyName;
            UserName = usrName;
            Password = passwd;
            setExportRecDir(folderDir);
            setRecordingCodecType(recordingCodecType);
        }

        public void setExportRecDir(string folderDir) { exportDir = folderDir; }

        public void setRecordingCodecType(PelneMex.CommonLib.VideoCodec recordingCodecType)
        {
            codec = recordingCodecType;
            // Setting SelectedItem raises SelectedIndexChanged, which assigns the same codec
            // again.
            cmbConversion.SelectedItem = recordingCodecType;
        }

        /// <summary>The range runs from the start date at startHour:startMinute:startSec up to the end date at endHour:endMinute:endSec.</summary>
        public void setLocalRecordingDates(DateTime searchStartDate, DateTime searchEndDate, int startHour, int startMinute, int startSec,
            int endHour, int endMinute, int endSec)
        {
            // Only the date part of each argument is used, so startHour 9, startMinute 30,
            // startSec 15 gives 09:30:15 on the start date. An end at or before the start makes
            // downloadThread loop zero times and report completion.
            startTime = searchStartDate.Date.Add(new TimeSpan(startHour, startMinute, startSec));
            endTime = searchEndDate.Date.Add(new TimeSpan(endHour, endMinute, endSec));
            // Resetting position makes a later resumeExport begin at the new range's start.
            position = startTime;
        }

        public void setExportPanelToolBarVisible(bool isVisible) { pnlExport.Visible = isVisible; }

        public void setSubExportPanelPlayerCtrlsToolBarVisible(bool isVisible) { pnlSubExport.Visible = isVisible; }

        /// <summary>Downloads the range from its start.</summary>
        public void startExport()
        {
            position = startTime;
            startLocalRecThread();
        }

        public void stopExport() { stopLocalThread(); }

        /// <summary>Goes on with the range from the first minute not yet on disk.</summary>
        public void resumeExport() { startLocalRecThread(); }

        /// <summary>Starts the download thread from the current position; nothing while one still runs.</summary>
        public void startLocalRecThread()
        {
            // A restart made right after stopLocalThread is dropped if the old thread has not yet
            // ended.
            if (IsDownloading) return;
            stopRequested = false;
            // A background thread does not keep the process alive on exit.
            worker = new Thread(downloadThread) { IsBackground = true, Name = "MivibexRecorder " + CamIndex };
            worker.Start();
        }

        /// <summary>Asks the download thread to end; IsDownloading stays true until it has.</summary>
        public void stopLocalThread()
        {
            stopRequested = true;
            HttpWebRequest r = request;
            // Copied first because the worker sets request to null in its finally block. Abort
            // makes GetResponse or the stream read throw, and the catch then returns quietly
            // because stopRequested is set.
            if (r != null) r.Abort();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) stopLocalThread();
            base.Dispose(disposing);
        }

        private void downloadThread()
        {
            try
            {
                // At least 1 so that a zero-length range does not divide by zero. Progress is
                // measured against the whole range, so a resumed download starts partway up the
                // bar.
                double total = Math.Max(1, (endTime - startTime).TotalSeconds);
                // Less than a whole second left cannot be asked for, because startSec and endSec
                // are whole seconds.
                while (!stopRequested && endTime - position >= TimeSpan.FromSeconds(1))
                {
                    // For example, position 10:07:42.5 gives minute 10:07:00, and chunkEnd is
                    // 10:08:00 unless endTime comes earlier.
                    DateTime minute = position.AddTicks(-(position.Ticks % TimeSpan.TicksPerMinute));
                    DateTime chunkEnd = minute.AddMinutes(1) < endTime ? minute.AddMinutes(1) : endTime;
                    setStatus("Downloading " + position.ToString("HH:mm:ss") + " - " + chunkEnd.ToString("HH:mm:ss"),
                        (int)((position - startTime).TotalSeconds * 100 / total));
                    // endSec is inclusive: chunkEnd 10:08:00 gives 59, and chunkEnd 10:07:30 gives
                    // 29. startSec is non-zero only for the first, or a resumed, minute, since
                    // later positions sit on minute boundaries.
                    request = (HttpWebRequest)WebRequest.Create((Encrypted ? "https://" : "http://") + ZerverIP
                        + "/vz-cgi/downloadRecording?camIndex=" + CamIndex + "&year=" + minute.Year + "&month=" + minute.Month
                        + "&day=" + minute.Day + "&hour=" + minute.Hour + "&minute=" + minute.Minute + "&startSec=" + position.Second
                        + "&endSec=" + ((int)(chunkEnd - minute).TotalSeconds - 1) + "&fpsLimit=" + ViewFR);
                    // Basic credentials go out on the first request rather than after a challenge,
                    // with user name and password joined by a colon.
                    request.Headers["Authorization"] = "Basic " + Convert.ToBase64String(Encoding.ASCII.GetBytes(UserName + ":" + Password));
                    request.Timeout = 60000;
                    using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                    using (Stream stream = response.GetResponseStream())
                    {
                        // The folder comes from the minute, not the position, so a partial first
                        // minute still lands in that minute's folder.
                        string folder = Path.Combine(exportDir, "cam" + CamIndex, minute.ToString("yyyy"), minute.ToString("MM"), minute.ToString("dd"),
                            minute.ToString("HH"), minute.ToString("mm"));
                        Directory.CreateDirectory(folder);
                        // A multipart body is split into JPEG frames; any other body is saved
                        // whole as one clip, whatever codec is selected.
                        if (response.ContentType.StartsWith("multipart", StringComparison.OrdinalIgnoreCase))
                            writeFrames(stream, folder);
                        else
                            writeClip(stream, Path.Combine(folder, (codec == PelneMex.CommonLib.VideoCodec.ACC ? "a" : "m") + CamIndex
                                + position.ToString("-yyyy-MM-dd-HH_mm_ss") + ".mp4"));
                    }
                    // Advanced only after the minute is fully on disk, so resuming repeats an
                    // interrupted minute from its start.
                    position = chunkEnd;
                    CURR_DISP_TIME = chunkEnd;
                    FIN_DISP_SEC = true;
                    if (FinDisplayingSec != null) FinDisplayingSec(this, true);
                }
                if (stopRequested)
                {
                    setStatus("Stopped at " + position.ToString("HH:mm:ss"), -1);
                    return;
                }
                setStatus("Download complete", 100);
                if (OnDownloadComplete != null) OnDownloadComplete(this, ZerverIP, CamIndex.ToString());
            }
            catch (Exception ex)
            {
                // An exception caused by stopping raises no error event and leaves the last status
                // text unchanged.
                if (stopRequested) return;
                setStatus(ex.Message, -1);
                if (OnErrorOccured != null) OnErrorOccured(ex, ex.Message);
            }
            finally { request = null; }
        }

        private void writeClip(Stream stream, string file)
        {
            // The body is written to a .part file and then renamed, so the final name only ever
            // holds a complete clip. File.Move will not overwrite, hence the delete first.
            string part = file + ".part";
            using (FileStream fs = File.Create(part)) stream.CopyTo(fs);
            File.Delete(file);
            File.Move(part, file);
            fileOnDisk(file);
        }

        /// <summary>The parts of a multipart JPEG stream, a second at a time, into one folder a second.</summary>
        private void writeFrames(Stream stream, string folder)
        {
            // Buffers the frames that share one TIME, and writes them out when a frame with
            // another TIME arrives and once more at the end of the stream.
            secondData second = null;
            while (true)
            {
                string line, pragma = null;
                int length = -1;
                do line = readLine(stream); while (line != null && line.Length == 0);
                for (; !string.IsNullOrEmpty(line); line = readLine(stream))
                {
                    if (line.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase)) length = int.Parse(line.Substring(15).Trim());
                    else if (line.StartsWith("Pragma:", StringComparison.OrdinalIgnoreCase)) pragma = line.Substring(7).Trim();
                }
                // The closing boundary has no frame after it.
                if (length < 0) break;
                imageData image = new imageData { IMAGEBYTES = new byte[length] };
                for (int read = 0, n; read < length; read += n)
                    if ((n = stream.Read(image.IMAGEBYTES, read, length - read)) <= 0) throw new IOException("Recording stream ended inside a frame");
                string[] info = pragma.Split(';');
                image.TIME = DateTime.Parse(info[0], System.Globalization.CultureInfo.InvariantCulture);
                image.SEQUENCE = info[1];
                image.COPIES = int.Parse(info[2]);
                // Frames are expected to arrive grouped by time. If a time comes back later, it
                // starts a fresh secondData, and its files overwrite that second's earlier ones.
                if (second != null && second.TIME != image.TIME) writeSecond(second, folder);
                if (second == null || second.TIME != image.TIME) second = new secondData { TIME = image.TIME };
                // The sequence number modulo the slot count picks the frame's slot in the second.
                second.AddImageData(int.Parse(info[1]) % second.ImgDataCount(), image);
                second.SECDATAPRESENT = true;
            }
            if (second != null) writeSecond(second, folder);
        }

        private void writeSecond(secondData second, string folder)
        {
            // Each second gets a two-digit folder under the minute folder, and its files are named
            // by slot index ("00", "01", …), so they sort in slot order.
            string dir = Path.Combine(folder, second.TIME.ToString("ss"));
            Directory.CreateDirectory(dir);
            for (int i = 0; i < second.ImgDataCount(); i++)
            {
                imageData image = second.getImageData(i);
                // Empty slots are skipped, which can leave gaps in the file numbering.
                if (image.IMAGEBYTES == null) continue;
                string file = Path.Combine(dir, i.ToString("00") + ".jpg");
                File.WriteAllBytes(file, image.IMAGEBYTES);
                fileOnDisk(file);
            }
        }

        private void fileOnDisk(string file)
        {
            if (OnFileDownloadedToDisk != null) OnFileDownloadedToDisk(this, file);
        }

        private static string readLine(Stream stream)
        {
            // Reads one byte at a time so that nothing past the line is buffered away from the
            // frame body read that follows. CR bytes are dropped, and each byte becomes one char.
            StringBuilder sb = new StringBuilder();
            int b;
            while ((b = stream.ReadByte()) >= 0 && b != '\n')
                if (b != '\r') sb.Append((char)b);
            // Returns null only when the stream has ended with nothing read; a blank line gives an
            // empty string.
            return b < 0 && sb.Length == 0 ? null : sb.ToString();
        }

        private void setStatus(string text, int percent)
        {
            // Before the handle exists BeginInvoke would throw, so only the label is set directly
            // and the progress bar is left alone.
            if (!IsHandleCreated) { lblStatus.Text = text; return; }
            BeginInvoke((MethodInvoker)delegate
            {
                lblStatus.Text = text;
                // A negative percent leaves the bar where it was; anything over 100 is clamped to
                // 100.
                if (percent >= 0) progress.Value = Math.Min(100, percent);
            });
        }
    }
}
