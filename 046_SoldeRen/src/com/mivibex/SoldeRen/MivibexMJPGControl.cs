using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using PelneMex;
using static PelneMex.CommonLib;

namespace com.mivibex.SoldeRen
{
    /// <summary>
    /// Live MJPEG view of one NVR camera: reads the NVR's livemjpg stream (one JPEG a multipart part),
    /// shows the frames with an alert text over them, reconnects up to TotalReconnAttempts times,
    /// drives optical or digital PTZ and presets through VEPTZController, and has a tool bar whose
    /// buttons are passed on as ButtonMouseDown.
    /// </summary>
    public class MivibexMJPGControl : UserControl
    {
        #region constants
        private const string ModuleName = "MivibexMJPGControl";
        private const string CONTENT_LENGTH_HEADER_PREFIX = "Content-Length: ";
        private const int SERVERTIMEOUT = 5000;
        private const int RECONNECT_DELAY = 500;
        private const int NO_FISHEYE = 0;
        private const int STEELGRAY = 1;
        private const int AQUABLUE = 2;
        private static readonly string CommFilesPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"/CalraNia/CommonFiles";
        #endregion

        #region delegates and events
        public delegate void ButtonMouseDownHandler(object sender, BtnType enumBtnType, MouseEventArgs e);
        public delegate void RetryLimitReachedHandler();
        /// <summary>A tool bar button was pressed.</summary>
        public event ButtonMouseDownHandler ButtonMouseDown;
        /// <summary>The video was clicked (when ClickEnabled).</summary>
        public event EventHandler MJPGControl_MouseDown;
        public event EventHandler MJPGControl_MouseEnter;
        /// <summary>Raised only when the pointer has left the whole control, not when it moves onto a child.</summary>
        public event EventHandler MJPGControl_MouseLeave;
        /// <summary>The stream failed TotalReconnAttempts times in a row; raised on the UI thread.</summary>
        public event RetryLimitReachedHandler RetryLimitReached;
        #endregion

        #region fields
        /// <summary>One live stream: its UID on the NVR, its reader thread and the request being read.</summary>
        private sealed class LiveStream
        {
            public string Uid, Url;
            public volatile bool Stop;
            public volatile HttpWebRequest Request;
            public Thread Thread;
        }

        private JaldeVan.VZCGIControl mCGIctrl;
        private readonly VEPTZController mobjPTZControl = new VEPTZController();
        private DigitalPreset mDigPreset;
        private Hashtable htDigPresets = new Hashtable();
        private string strDigPresetFileName;
        private LiveStream mLive;
        private bool mbIsInitialized;

        private readonly object mFrameLock = new object();
        private Bitmap mCurrFrame;
        private DateTime mCurrFrameTime;
        private int miFetchCount, miDispCount;
        private DateTime mdtFetchCountStart, mdtDispCountStart;

        private bool mAlertTextVisible;
        private string mAlertText = "";
        private Font mAlertFont = new Font("Arial", 14f, FontStyle.Bold);
        private Brush mAlertBrush = Brushes.Red;

        private bool mbShowToolbar, mbToolBarHover, mbMouseInside, bAutoStart;
        private int piTheme;

        private readonly Label mLblStatus = new Label();
        private readonly FlowLayoutPanel panelToolBar = new FlowLayoutPanel();
        private readonly Button btnFullScreen, btnPlayback, btnPanic, btnFishEye, btnPrint;
        private readonly Button btnMoveUp, btnMoveDown, btnMoveLeft, btnMoveRight, btnZoomIn, btnZoomOut, btnGoToPreset, btnSetPreset;
        private readonly NumericUpDown numUpDownPreset = new NumericUpDown { Name = "numUpDownPreset", Minimum = 1, Maximum = 10, Width = 40 };
        #endregion

        public MivibexMJPGControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            BackColor = Color.FromArgb(224, 224, 224);
            UseDispose = true;
            ClickEnabled = true;
            TotalReconnAttempts = 10;
            DownsampleWidth = 160;
            FisheyeViewMode = 1;
            FisheyeZoom = 0.5f;

            mLblStatus.Name = "mLblStatus";
            mLblStatus.Dock = DockStyle.Bottom;
            mLblStatus.Height = 18;
            mLblStatus.TextAlign = ContentAlignment.MiddleCenter;
            mLblStatus.BorderStyle = BorderStyle.FixedSingle;
            mLblStatus.Visible = false;
            mLblStatus.MouseDown += (s, e) => video_MouseDown(s, e);

            panelToolBar.Name = "panelToolBar";
            panelToolBar.Dock = DockStyle.Top;
            panelToolBar.Height = 26;
            panelToolBar.Visible = false;
            btnFullScreen = toolButton("btnFullScreen", "[ ]", BtnType.FullScreen);
            btnPlayback = toolButton("btnPlayback", "PB", BtnType.InstantPlayback);
            btnPanic = toolButton("btnPanic", "!", BtnType.Panic);
            btnFishEye = toolButton("btnFishEye", "FE", BtnType.Fisheye);
            btnPrint = toolButton("btnPrint", "Prt", BtnType.Print);
            btnMoveLeft = ptzButton("btnMoveLeft", "<", PtzCmd.MoveLeft);
            btnMoveRight = ptzButton("btnMoveRight", ">", PtzCmd.MoveRight);
            btnMoveUp = ptzButton("btnMoveUp", "^", PtzCmd.MoveUp);
            btnMoveDown = ptzButton("btnMoveDown", "v", PtzCmd.MoveDown);
            btnZoomIn = ptzButton("btnZoomIn", "+", PtzCmd.ZoomIn);
            btnZoomOut = ptzButton("btnZoomOut", "-", PtzCmd.ZoomOut);
            panelToolBar.Controls.Add(numUpDownPreset);
            btnGoToPreset = addButton("btnGoToPreset", "Go");
            btnGoToPreset.Click += (s, e) => goToPreset((int)numUpDownPreset.Value);
            btnSetPreset = addButton("btnSetPreset", "Set");
            btnSetPreset.Click += (s, e) => setPreset((int)numUpDownPreset.Value);

            Controls.Add(panelToolBar);
            Controls.Add(mLblStatus);
            foreach (Control c in new Control[] { this, panelToolBar, mLblStatus, numUpDownPreset })
            {
                c.MouseEnter += control_MouseEnter;
                c.MouseLeave += control_MouseLeave;
            }
            MouseDown += video_MouseDown;
            mobjPTZControl.DigitalPTZChanged += UpdateDigitalPTZ;
            mobjPTZControl.setPtzCmd(PtzCmd.None);
        }

        #region tool bar
        private Button addButton(string name, string text)
        {
            var b = new Button { Name = name, Text = text, Width = 30, Height = 22, Margin = new Padding(1), FlatStyle = FlatStyle.Flat };
            b.MouseEnter += control_MouseEnter;
            b.MouseLeave += control_MouseLeave;
            panelToolBar.Controls.Add(b);
            return b;
        }

        private Button toolButton(string name, string text, BtnType type)
        {
            var b = addButton(name, text);
            b.MouseDown += (s, e) => { if (ButtonMouseDown != null) ButtonMouseDown(this, type, e); };
            return b;
        }

        /// <summary>A PTZ button sends its command on press and a stop on release (continuous moves).</summary>
        private Button ptzButton(string name, string text, PtzCmd cmd)
        {
            var b = addButton(name, text);
            b.MouseDown += (s, e) => { setPtzCmd(cmd); DoPtzOperation(); };
            b.MouseUp += (s, e) => { setPtzCmd(PtzCmd.StopMoving); DoPtzOperation(); };
            return b;
        }

        /// <summary>
        /// Shows or hides the tool bar and its buttons. The search-playback and instant-playback
        /// flags share the one playback button.
        /// </summary>
        public void showToolBarButtons(bool pShowToolBar, bool pShowFullScreenBtn, bool pShowSearchPbCtrl,
                                       bool pShowPanicBtn, bool pShowInstPlaybackBtn, bool pShowFisheyeBtn,
                                       bool pShowPtzButtons, bool pShowPrintBtn)
        {
            mbShowToolbar = pShowToolBar;
            btnFullScreen.Visible = pShowFullScreenBtn;
            btnPlayback.Visible = pShowSearchPbCtrl || pShowInstPlaybackBtn;
            btnPanic.Visible = pShowPanicBtn;
            btnFishEye.Visible = pShowFisheyeBtn;
            btnPrint.Visible = pShowPrintBtn;
            foreach (Control c in new Control[] { btnMoveUp, btnMoveDown, btnMoveLeft, btnMoveRight, btnZoomIn, btnZoomOut, numUpDownPreset, btnGoToPreset, btnSetPreset })
                c.Visible = pShowPtzButtons;
            panelToolBar.Visible = mbShowToolbar && (!mbToolBarHover || mbMouseInside);
        }

        /// <summary>With hover on, the tool bar shows only while the pointer is over the control.</summary>
        public void setToolBarHover(bool bHover)
        {
            mbToolBarHover = bHover;
            panelToolBar.Visible = mbShowToolbar && (!mbToolBarHover || mbMouseInside);
        }

        private void control_MouseEnter(object sender, EventArgs e)
        {
            if (mbMouseInside) return;
            mbMouseInside = true;
            if (mbToolBarHover) panelToolBar.Visible = mbShowToolbar;
            if (MJPGControl_MouseEnter != null) MJPGControl_MouseEnter(this, e);
        }

        private void control_MouseLeave(object sender, EventArgs e)
        {
            if (ClientRectangle.Contains(PointToClient(Cursor.Position))) return;
            mbMouseInside = false;
            if (mbToolBarHover) panelToolBar.Visible = false;
            if (MJPGControl_MouseLeave != null) MJPGControl_MouseLeave(this, e);
        }

        private void video_MouseDown(object sender, MouseEventArgs e)
        {
            if (ClickEnabled && MJPGControl_MouseDown != null) MJPGControl_MouseDown(this, e);
        }
        #endregion

        #region properties
        public string NvrIP { get; set; }
        public int CamIndex { get; set; }
        public string CameraName { get; set; }
        public string CameraBrand { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public bool Encrypted { get; set; }
        public CommonLib.EPtzType PTZType { get; set; }
        /// <summary>Frames a second asked of the NVR.</summary>
        public int ViewFR { get; set; }
        /// <summary>Failed connections in a row after which RetryLimitReached is raised.</summary>
        public int TotalReconnAttempts { get; set; }
        /// <summary>Asks the NVR for frames DownsampleWidth pixels wide.</summary>
        public bool IsDownsample { get; set; }
        public int DownsampleWidth { get; set; }
        public bool MegaPixelCamera { get; set; }
        public int FisheyeCam { get; set; }
        public int FisheyeViewMode { get; set; }
        public float FisheyePan { get; set; }
        public float FisheyeTilt { get; set; }
        public float FisheyeZoom { get; set; }
        /// <summary>A frame that is replaced is disposed at once.</summary>
        public bool UseDispose { get; set; }
        /// <summary>Clicks on the video raise MJPGControl_MouseDown.</summary>
        public bool ClickEnabled { get; set; }
        /// <summary>Errors and the speed-test lines are written here when it is set.</summary>
        public StreamWriter errorStreamWriter { get; set; }
        /// <summary>Writes the frames fetched each second to errorStreamWriter.</summary>
        public bool FetchSpeedTest { get; set; }
        /// <summary>Writes the frames displayed each second to errorStreamWriter.</summary>
        public bool DispSpeedTest { get; set; }

        /// <summary>Setting it to true starts the live video (init must have run).</summary>
        public bool AutoStart
        {
            get { return bAutoStart; }
            set { bAutoStart = value; if (bAutoStart && mbIsInitialized) showLiveVideo(); }
        }

        public Color StatusLblBackColor
        {
            get { return mLblStatus.BackColor; }
            set { mLblStatus.BackColor = value; }
        }

        public BorderStyle StatusLblBorderStyle
        {
            get { return mLblStatus.BorderStyle; }
            set { mLblStatus.BorderStyle = value; }
        }

        /// <summary>STEELGRAY (1) or AQUABLUE (2) colour the tool bar; other values leave it.</summary>
        public int Theme
        {
            get { return piTheme; }
            set
            {
                if (value == STEELGRAY) panelToolBar.BackColor = Color.LightGray;
                else if (value == AQUABLUE) panelToolBar.BackColor = Color.Navy;
                piTheme = value;
            }
        }
        #endregion

        #region init and live video
        /// <summary>
        /// Sets the camera and connects the PTZ controller. Digital presets saved for this NVR and
        /// camera are read back. pbUseIPP and pbLoadFisheyeLib choose decoders the control does not have.
        /// </summary>
        public void init(string pstrNVRIP, int piCamIndex, string pstrCameraName, string pstrCameraBrand,
                         string pstrUserName, string pstrPassword, int piCamFps, CommonLib.EPtzType pePtzType,
                         bool pbUseIPP, bool pbMegaPixelCamera, int piFisheyeCam, bool pbLoadFisheyeLib)
        {
            try
            {
                NvrIP = pstrNVRIP;
                CamIndex = piCamIndex;
                CameraName = pstrCameraName;
                CameraBrand = pstrCameraBrand ?? "";
                UserName = pstrUserName;
                Password = pstrPassword;
                ViewFR = piCamFps;
                PTZType = pePtzType;
                MegaPixelCamera = pbMegaPixelCamera;
                FisheyeCam = piFisheyeCam;

                mCGIctrl = new JaldeVan.VZCGIControl(NvrIP);
                mCGIctrl.USERNAME = UserName;
                mCGIctrl.PASSWORD = Password;
                mCGIctrl.ENCRYPTED = Encrypted;
                // The live stream holds one connection for as long as it runs; the CGI calls need others.
                ServicePointManager.FindServicePoint(new Uri(CommonLib.ProtocolPrefix + NvrIP)).ConnectionLimit = 64;

                mDigPreset = new DigitalPreset(Width, Height);
                mobjPTZControl.ConnectPTZ(NvrIP, CamIndex, CameraBrand, PTZType, UserName, Password,
                                          VideoCodec.MJPEG, mDigPreset, Encrypted);
                htDigPresets = new Hashtable();
                strDigPresetFileName = CommFilesPath + "/DigitalPresets/" + NvrIP + "-" + CamIndex + "-digitalPresets.xml";
                if (File.Exists(strDigPresetFileName))
                    mobjPTZControl.readDigitalPresets(ref htDigPresets, strDigPresetFileName);
                mbIsInitialized = true;
            }
            catch (Exception ex)
            { logError("init", ex); }
        }

        /// <summary>Starts reading the camera's live MJPEG stream; a stream already running is stopped first.</summary>
        public void showLiveVideo()
        {
            if (!mbIsInitialized || string.IsNullOrEmpty(NvrIP))
            {
                showStatus("Error displaying Live Video: Initialize the control first", true);
                return;
            }
            stopStream();
            var live = new LiveStream();
            live.Uid = (new Random().Next() + (long)DateTime.UtcNow.TimeOfDay.TotalMilliseconds + CamIndex).ToString();
            live.Url = mCGIctrl.getLiveMjpgUrl((short)CamIndex, (short)ViewFR, live.Uid);
            if (IsDownsample)
                live.Url += "&downsample=1&downsampleWidth=" + DownsampleWidth;
            live.Thread = new Thread(() => fetchVideoThread(live)) { IsBackground = true, Name = ModuleName + " " + CamIndex };
            mLive = live;
            live.Thread.Start();
        }

        /// <summary>Ends the live stream on the NVR (killLiveMjpg) and here.</summary>
        public void stopLiveVideo()
        {
            stopStream();
            showStatus("Video Stopped", true);
        }

        private void stopStream()
        {
            var live = mLive;
            mLive = null;
            if (live == null) return;
            live.Stop = true;
            mCGIctrl.killLiveMjpg(live.Uid);
            var req = live.Request;
            if (req != null) req.Abort();
            if (Thread.CurrentThread != live.Thread) live.Thread.Join(2000);
        }

        /// <summary>
        /// Reads the stream part by part and shows each frame. A failed connection or a broken
        /// stream counts one attempt; TotalReconnAttempts failures in a row end the stream and raise
        /// RetryLimitReached. A frame received resets the count.
        /// </summary>
        private void fetchVideoThread(LiveStream live)
        {
            int iAttempts = 0;
            while (!live.Stop)
            {
                HttpWebResponse response = null;
                try
                {
                    showStatus(iAttempts == 0 ? "Connecting..." : "Reconnecting (" + iAttempts + ")...", true);
                    var request = (HttpWebRequest)WebRequest.Create(live.Url);
                    request.PreAuthenticate = true;
                    request.Credentials = new NetworkCredential(UserName, Password);
                    request.Headers.Add("Authorization", "basic " + Convert.ToBase64String(Encoding.ASCII.GetBytes(UserName + ":" + Password)));
                    request.Timeout = request.ReadWriteTimeout = SERVERTIMEOUT;
                    request.Pipelined = false;
                    request.KeepAlive = false;
                    live.Request = request;
                    if (live.Stop) break;
                    response = (HttpWebResponse)request.GetResponse();
                    var stream = new BufferedStream(response.GetResponseStream());
                    byte[] imageBytes;
                    bool bFirstFrame = true;
                    while (!live.Stop && (imageBytes = readFrame(stream)) != null)
                    {
                        Bitmap frame;
                        using (var ms = new MemoryStream(imageBytes))
                        using (var img = Image.FromStream(ms))
                            frame = new Bitmap(img);
                        if (live.Stop) { frame.Dispose(); break; }
                        if (bFirstFrame) showStatus("", false);
                        bFirstFrame = false;
                        iAttempts = 0;
                        setFrame(frame);
                    }
                }
                catch (Exception ex)
                {
                    if (!live.Stop) logError("fetchVideoThread", ex);
                }
                finally
                {
                    live.Request = null;
                    if (response != null) response.Close();
                }
                if (live.Stop) break;
                if (++iAttempts >= TotalReconnAttempts)
                {
                    showStatus("Error displaying Live Video: Cannot connect to NVR " + NvrIP, true);
                    onUiThread(() => { if (RetryLimitReached != null) RetryLimitReached(); });
                    break;
                }
                Thread.Sleep(RECONNECT_DELAY);
            }
        }

        /// <summary>
        /// One part of the multipart stream: skips header blocks up to one with Content-Length (as
        /// the NVR's other MJPEG readers do), then reads that many image bytes and the CRLF after
        /// them. Null when the stream ends.
        /// </summary>
        private static byte[] readFrame(Stream stream)
        {
            string headers;
            do
            {
                var sb = new StringBuilder();
                while (!(sb.Length >= 4 && sb[sb.Length - 1] == '\n' && sb[sb.Length - 2] == '\r' && sb[sb.Length - 3] == '\n' && sb[sb.Length - 4] == '\r'))
                {
                    int b = stream.ReadByte();
                    if (b < 0) return null;
                    sb.Append((char)b);
                }
                headers = sb.ToString();
            } while (headers.IndexOf(CONTENT_LENGTH_HEADER_PREFIX) < 0);
            int start = headers.IndexOf(CONTENT_LENGTH_HEADER_PREFIX) + CONTENT_LENGTH_HEADER_PREFIX.Length;
            int length = int.Parse(headers.Substring(start, headers.IndexOfAny(new[] { '\r', '\n' }, start) - start).Trim());
            var image = new byte[length + 2];
            for (int got = 0, n; got < image.Length; got += n)
                if ((n = stream.Read(image, got, image.Length - got)) <= 0) return null;
            Array.Resize(ref image, length);
            return image;
        }

        private void setFrame(Bitmap frame)
        {
            lock (mFrameLock)
            {
                if (UseDispose && mCurrFrame != null) mCurrFrame.Dispose();
                mCurrFrame = frame;
                mCurrFrameTime = DateTime.Now;
            }
            if (FetchSpeedTest) speedTestLine("fetch", ref miFetchCount, ref mdtFetchCountStart);
            onUiThread(Invalidate);
        }

        /// <summary>Counts a frame; once a second writes the count to errorStreamWriter.</summary>
        private void speedTestLine(string what, ref int count, ref DateTime since)
        {
            count++;
            if (DateTime.Now - since < TimeSpan.FromSeconds(1)) return;
            var w = errorStreamWriter;
            if (w != null) lock (w) { w.WriteLine(DateTime.Now.ToString("HH:mm:ss") + " " + ModuleName + " camera " + CamIndex + " " + what + " fps: " + count); w.Flush(); }
            count = 0;
            since = DateTime.Now;
        }

        private void onUiThread(Action a)
        {
            try
            {
                if (InvokeRequired && IsHandleCreated) BeginInvoke(a);
                else a();
            }
            catch (InvalidOperationException) { }   // the control is gone
        }
        #endregion

        #region display, frame capture and status
        /// <summary>The part of the frame on view: the digital zoom rectangle, scaled from the control size it was made for.</summary>
        private Rectangle viewedPart(Bitmap frame)
        {
            var p = mDigPreset;
            if (PTZType != CommonLib.EPtzType.Digital || p == null || p.mfDigPreZoomRectWidth <= 0 || p.mfCtrlWidth <= 0 || p.mfCtrlHeight <= 0)
                return new Rectangle(0, 0, frame.Width, frame.Height);
            float sx = frame.Width / p.mfCtrlWidth, sy = frame.Height / p.mfCtrlHeight;
            var r = Rectangle.Round(new RectangleF(p.mfDigPreZoomRectTLX * sx, p.mfDigPreZoomRectTLY * sy, p.mfDigPreZoomRectWidth * sx, p.mfDigPreZoomRectHeight * sy));
            r.Intersect(new Rectangle(0, 0, frame.Width, frame.Height));
            return r;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var area = ClientRectangle;
            if (panelToolBar.Visible) { area.Y += panelToolBar.Height; area.Height -= panelToolBar.Height; }
            lock (mFrameLock)
                if (mCurrFrame != null)
                    e.Graphics.DrawImage(mCurrFrame, area, viewedPart(mCurrFrame), GraphicsUnit.Pixel);
            if (mAlertTextVisible && !string.IsNullOrEmpty(mAlertText))
                e.Graphics.DrawString(mAlertText, mAlertFont, mAlertBrush, area.X + 4, area.Y + 4);
            if (DispSpeedTest) speedTestLine("display", ref miDispCount, ref mdtDispCountStart);
        }

        /// <summary>
        /// A copy of the frame on view (the digital zoom part of it), or null before the first
        /// frame; dtTime gets the time the frame arrived.
        /// </summary>
        public Bitmap getCurrentDispFrame(ref DateTime dtTime)
        {
            lock (mFrameLock)
            {
                if (mCurrFrame == null) return null;
                dtTime = mCurrFrameTime;
                return mCurrFrame.Clone(viewedPart(mCurrFrame), mCurrFrame.PixelFormat);
            }
        }

        /// <summary>Shows or hides the status line with the message; callable from any thread.</summary>
        public void showStatus(string pstrMessage, bool bShow)
        {
            onUiThread(() =>
            {
                mLblStatus.Text = pstrMessage;
                mLblStatus.Visible = bShow;
                if (bShow) mLblStatus.BringToFront();
            });
        }

        public void setAlertTextVisible(bool isVisible) { mAlertTextVisible = isVisible; Invalidate(); }

        public void setAlertText(string alertTxt) { mAlertText = alertTxt; Invalidate(); }

        public void setAlertFont(Font alertFont) { mAlertFont = alertFont; Invalidate(); }

        public void setAlertTextColor(Color alertTxtColor) { mAlertBrush = new SolidBrush(alertTxtColor); Invalidate(); }
        #endregion

        #region PTZ and presets
        public void setPtzCmd(CommonLib.PtzCmd ptzCmd)
        {
            mobjPTZControl.setPtzCmd(ptzCmd);
        }

        /// <summary>Runs the command set by setPtzCmd: a CGI move for optical PTZ, a new zoom rectangle for digital.</summary>
        public void DoPtzOperation()
        {
            mobjPTZControl.DoPtzOperation();
        }

        private void UpdateDigitalPTZ(DigitalPreset DigitalPTZPos)
        {
            mDigPreset = DigitalPTZPos;
            onUiThread(Invalidate);
        }

        /// <summary>
        /// Optical PTZ: the NVR stores the camera's position. Digital PTZ: the zoom rectangle (or the
        /// fisheye view) is kept under the number and in the digital presets file.
        /// </summary>
        public void setPreset(int iPresetNum)
        {
            try
            {
                if (PTZType == CommonLib.EPtzType.Optical)
                    mobjPTZControl.SetPreset(iPresetNum);
                else if (PTZType == CommonLib.EPtzType.Digital)
                {
                    DigitalPreset p = mDigPreset;
                    DigitalPreset objPreset = FisheyeCam == NO_FISHEYE
                        ? new DigitalPreset(NvrIP, CameraName, CamIndex, iPresetNum, p.mfCtrlWidth, p.mfCtrlHeight,
                              p.mfDigPreDZoomValue, p.mfDigPreZoomRectWidth, p.mfDigPreZoomRectHeight, p.mfDigPreZoomRectTLX, p.mfDigPreZoomRectTLY,
                              p.mfDigPreTNMarkTLX, p.mfDigPreTNMarkTLY, p.mfDigPreTNMarkBRX, p.mfDigPreTNMarkBRY)
                        : new DigitalPreset(NvrIP, CameraName, CamIndex, iPresetNum, FisheyeCam, FisheyePan, FisheyeTilt, FisheyeZoom);
                    htDigPresets[iPresetNum] = objPreset;
                    Directory.CreateDirectory(Path.GetDirectoryName(strDigPresetFileName));
                    if (!File.Exists(strDigPresetFileName))
                        mobjPTZControl.createDigiPresetXmlFile(strDigPresetFileName);
                    mobjPTZControl.AddPresetInXmlFile(strDigPresetFileName, objPreset, FisheyeCam != NO_FISHEYE);
                }
            }
            catch (Exception ex)
            { logError("setPreset", ex); }
        }

        /// <summary>
        /// Optical PTZ: the NVR moves the camera to the preset. Digital PTZ: a saved zoom rectangle
        /// comes back on view (not on fisheye views); an unset number does nothing.
        /// </summary>
        public void goToPreset(int iPresetNum)
        {
            try
            {
                if (PTZType == CommonLib.EPtzType.Optical)
                    mobjPTZControl.Preset(iPresetNum);
                else if (PTZType == CommonLib.EPtzType.Digital && FisheyeCam == NO_FISHEYE)
                {
                    var p = (DigitalPreset)htDigPresets[iPresetNum];
                    if (p == null) return;
                    // A copy goes on view, so later PTZ steps leave the saved preset as it is.
                    mDigPreset = new DigitalPreset(NvrIP, CameraName, CamIndex, iPresetNum, p.mfCtrlWidth, p.mfCtrlHeight,
                        p.mfDigPreDZoomValue, p.mfDigPreZoomRectWidth, p.mfDigPreZoomRectHeight, p.mfDigPreZoomRectTLX, p.mfDigPreZoomRectTLY,
                        p.mfDigPreTNMarkTLX, p.mfDigPreTNMarkTLY, p.mfDigPreTNMarkBRX, p.mfDigPreTNMarkBRY);
                    mobjPTZControl.setDigitalPreset(mDigPreset);
                    Invalidate();
                }
            }
            catch (Exception ex)
            { logError("goToPreset", ex); }
        }
        #endregion

        private void logError(string function, Exception ex)
        {
            var w = errorStreamWriter;
            if (w != null) lock (w) { w.WriteLine(DateTime.Now.ToString("HH:mm:ss") + " " + ModuleName + "." + function + ": " + ex.Message); w.Flush(); }
            else CommonLib.logError(ModuleName, function, ex);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (mLive != null) stopStream();
                lock (mFrameLock) if (mCurrFrame != null) { mCurrFrame.Dispose(); mCurrFrame = null; }
            }
            base.Dispose(disposing);
        }
    }
}
