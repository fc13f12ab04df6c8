using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace PelneMex.VideoControls
{
	public class SyncPlayback : System.Windows.Forms.UserControl
	{
        #region Local Constants
        private const int SECOND = 1000;
        private const short HALFSEC = 500;
        /// <summary>
        /// Gap in pixels between neighbouring views in the 2-, 4-, 9- and 16-view grids; it is
        /// added after a view's width or height when the next view's position is worked out.
        /// </summary>
        private const short INTERCLEARANCE = 2;
        /// <summary>
        /// findSize makes every view XASPECT units wide for each YASPECT high, so view sizes are
        /// always a multiple of 4 by 3.
        /// </summary>
        private const short XASPECT = 4;
        private const short YASPECT = 3;
        /// <summary>
        /// Slot numbers used by the grid methods; FIRSTCAM is also the start of every per-slot
        /// loop.
        /// </summary>
        private const short FIRSTCAM = 0;
        private const short SECCAM = 1;
        private const short THIRDCAM = 2;
        private const short FOURTHCAM = 3;
        private const short FIFTHCAM = 4;
        private const short SIXTHCAM = 5;
        private const short SEVENTHCAM = 6;
        private const short EIGHTHCAM = 7;
        private const short NINETHCAM = 8;
        private const short TENTHCAM = 9;
        private const short ELEVENTHCAM = 10;
        private const short TWELVETHCAM = 11;
        private const short THIRTEENTHCAM = 12;
        private const short FOURTEENTHCAM = 13;
        private const short FIFTEENTHCAM = 14;
        private const short SIXTEENTHCAM = 15;
        private const string NOCAMERA = "No Camera";
        /// <summary>
        /// Playback speed codes kept in SPEED. Each is one less than the matching index in the
        /// speed combo boxes (".5 X" at 0 up to "4 X" at 4), which is why code writes NORMAL + 1 to
        /// select "1 X". The number is also cast straight to CommonLib.PlaybackSpeed when commands
        /// are sent.
        /// </summary>
        private const int SLOW = -1;
        private const int NORMAL = 0;
        private const int SPEED2X = 1;
        private const int SPEED3X = 2;
        private const int SPEED4X = 3;
        private const string APPLNAME = "SyncPlayback";
        /// <summary>
        /// The two texts lnklblApply toggles between; its click handler switches on the link's
        /// current text, so these strings must match the designer's initial "Apply All" exactly.
        /// </summary>
        private const string STRAPPLY_SELECTED = "Apply Selected";
        private const string STRAPPLY_ALL = "Apply All";
        /// <summary>
        /// Height given to panelMulti when only its top bar shows, as for a single camera or after
        /// the ISO group is hidden.
        /// </summary>
        private const int TOPHEIGHT = 40;
        private const int FILLHEIGHT = 80;
        private const string HTTP = "http://";
        /// <summary>
        /// setPROTOCOL compares its argument to this exact string, case included, to decide whether
        /// slots are marked encrypted.
        /// </summary>
        private const string HTTPS = "https://";
        private static string AppDataPath =
            System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData); //C:\ProgramData
        /// <summary>
        /// Folder passed to each view's setSearchParams during sync playback; per-camera playback
        /// passes RecDest instead. It is built once per process from the common application data
        /// folder and the product name.
        /// </summary>
        private static string AppStartupPath = AppDataPath + "/Example Systems/" + System.Windows.Forms.Application.ProductName;
        private static string ModuleName = "SyncPlayBack";
        /// <summary>
        /// Indexes into imgListIcons: 0 to 5 are the black icon set and 6 to 11 the white set in
        /// the same button order, so each WHITE constant equals its BLACK one plus 6.
        /// </summary>
        private const short PLAYBLACK = 0;
        private const short PAUSEBLACK = 1;
        private const short STOPBLACK = 2;
        private const short REVERSEBLACK = 3;
        private const short FORWARDBLACK = 4;
        private const short ISOBLACK = 5;
        private const short PLAYWHITE = 6;
        private const short PAUSEWHITE = 7;
        private const short STOPWHITE = 8;
        private const short REVERSEWHITE = 9;
        private const short FORWARDWHITE = 10;
        private const short ISOWHITE = 11;
        #endregion

        #region Local variables
		private IContainer components = null;
		private CamControlArray camViewArray;
		private int DRAW_WIDTH;
		private int DRAW_HEIGHT;
        /// <summary>
        /// Per-slot flag, true from the moment a search starts video in that slot until it is
        /// stopped. It starts with four entries and createLayout replaces it: four in sync mode,
        /// one per view otherwise.
        /// </summary>
        private bool[] requestVideoArray = new bool[4];
        private string strPROTOCOL = CommonLib.ProtocolPrefix;
        /// <summary>
        /// Encryption flag passed to every view's init. The per-slot setPROTOCOL sets it, so it
        /// holds the result for whichever slot was processed last.
        /// </summary>
        private bool mbEncrypted = false;
        /// <summary>
        /// While true, sizeAndPositionControl appends new views instead of moving existing ones.
        /// The create*View methods set it and each grid method clears it once its views exist.
        /// </summary>
        private bool bCreate = false;
        /// <summary>
        /// Backing field of CLEARANCE: the margin in pixels findSize removes from each side of a
        /// cell and the grid methods add to the first view's position.
        /// </summary>
        private short siClearance = 3;     
        /// <summary>
        /// Last parent window state seen by SyncPlayback_Resize, used to skip redraws while
        /// minimized and on the resize that restores the window.
        /// </summary>
        private System.Windows.Forms.FormWindowState currParentWindowState = System.Windows.Forms.FormWindowState.Normal;
        /// <summary>
        /// Sync-mode transport state read and written by PlayMode; the setter compares against it
        /// before replacing it.
        /// </summary>
        private Mode enumSyncPlayMode = Mode.Stop;
        /// <summary>
        /// Per-slot modes for per-camera playback, sized to the view count by createLayout.
        /// GetPlayMode and SetPlayMode index it directly, so they need createLayout to have run in
        /// per-camera mode first.
        /// </summary>
        private Mode[] enumPlayMode;
        private Direction enumPlayDir = Direction.Forward;
        /// <summary>
        /// Current speed code, SLOW to SPEED4X, set by changeSpeed and the speed buttons and reused
        /// by PlayDirection when it restarts play.
        /// </summary>
        private int SPEED = 0;
        /// <summary>
        /// When true the per-camera buttons act on every slot; when false only on the slot selected
        /// in lbCameras. lnklblApply toggles it.
        /// </summary>
        private bool bApplyAll = false;
        private bool bSyncPlayback = true;
        /// <summary>
        /// Read by createLayout for a single per-camera view: true fills the bar with the play
        /// controls and hides the search panel.
        /// </summary>
        private bool bInstPlayback = true;
        /// <summary>
        /// Start of the last requested window, built from a date picker plus the hour, minute and
        /// second combo indexes.
        /// </summary>
        private DateTime PbStartTime;
        /// <summary>
        /// Recording destination handed to setSearchParams in per-camera playback. Every init call
        /// overwrites it, so the value from the last initialised slot applies to all slots.
        /// </summary>
        private string RecDest = "";
        private bool mbIsExportMode = false;
        /// <summary>
        /// Choices for both ISO length combos. Both are bound to this array and the Go handlers
        /// read ValueMem from it at the combo's selected index, so the index and the array stay in
        /// step.
        /// </summary>
        private IsoMin[] objIsoMin = new IsoMin[14];
        /// <summary>
        /// Counter CamControlArray_FinDisplayingSec uses to tell when every requested slot has
        /// finished its current second.
        /// </summary>
        private int FinDispSecCount = 0;
        /// <summary>
        /// Number of slots flagged in requestVideoArray. Searches raise it only when a slot's flag
        /// goes from false to true, so a repeated search does not count a slot twice.
        /// </summary>
        private int TotalRequestedVideo = 0;
        /// <summary>
        /// Recomputed on each sync search: true only if every slot's current codec is MJPEG, which
        /// turns on per-second events for lockstep playback.
        /// </summary>
        private bool bAllMJPGCams = true;
        /// <summary>
        /// View count the layout was built for; its numeric value is the loop bound of every
        /// per-slot method.
        /// </summary>
        private NoOfCam enumTotalCamera = NoOfCam.Zero;

        private System.Windows.Forms.Label lblExport;
        private System.Windows.Forms.Label lblColon;
        private System.Windows.Forms.Label lblColon1;
        private System.Windows.Forms.ToolTip toolTipPB;
        private System.Windows.Forms.Panel panelSyncTop;
        private System.Windows.Forms.Panel panelSyncFill;
        private System.Windows.Forms.Button btnSyncForward;
        private System.Windows.Forms.Button btnSyncReverse;
        private System.Windows.Forms.Label lblSyncSpeed;
        private System.Windows.Forms.ComboBox cmbSyncMin;
        private System.Windows.Forms.Label lblSyncFrom;
        private System.Windows.Forms.Label lblSyncDay;
        private System.Windows.Forms.ComboBox cmbSyncHour;
        private System.Windows.Forms.Button btnSyncStop;
        private System.Windows.Forms.Button btnSyncPause;
        private System.Windows.Forms.Button btnSyncPlay;
        private System.Windows.Forms.Button btnSyncSearch;
        private System.Windows.Forms.DateTimePicker dtSyncStartDate;
        private System.Windows.Forms.Label lblSyncCamera;
        private System.Windows.Forms.Button btnSyncGo;
        private System.Windows.Forms.ComboBox cmbSyncMinIso;
        private System.Windows.Forms.ComboBox cmbSyncHourIso;
        private System.Windows.Forms.Label lblSyncStartAt;
        private System.Windows.Forms.ComboBox cmSyncMinIso;
        private System.Windows.Forms.Button btnSyncViewSnapShots;
        private System.Windows.Forms.ListBox lbSyncCameras;
        private System.Windows.Forms.GroupBox grpBoxSyncExportISO;
        private System.Windows.Forms.LinkLabel lnklblApply;
        private System.Windows.Forms.Button btnHide;
        private System.Windows.Forms.GroupBox grpBoxExportISO;
        private System.Windows.Forms.Button btnGo;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cmbMinIso;
        private System.Windows.Forms.ComboBox cmbHourIso;
        private System.Windows.Forms.Label lblStartAt;
        private System.Windows.Forms.ComboBox cmMinIso;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ListBox lbCameras;
        private System.Windows.Forms.Label lblCamera;
        private System.Windows.Forms.Panel panelPlayControls;
        private System.Windows.Forms.Button btnPlay;
        private System.Windows.Forms.Button btnPause;
        private System.Windows.Forms.Button btnForward;
        private System.Windows.Forms.Button btnReverse;
        private System.Windows.Forms.Label lblSpeed;
        private System.Windows.Forms.Button btnStop;
        private System.Windows.Forms.Button btnViewSnapShots;
        private System.Windows.Forms.Button btnISO;
        private System.Windows.Forms.ComboBox cmbSpeed;
        private System.Windows.Forms.Button btnSearch;
        private System.Windows.Forms.ComboBox cmbMin;
        private System.Windows.Forms.Label lblFrom;
        private System.Windows.Forms.Label lblDay;
        private System.Windows.Forms.DateTimePicker dtTimePickStartDate;
        private System.Windows.Forms.ComboBox cmbHour;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox cmbSyncSpeed;
        private System.Windows.Forms.ImageList imgListIcons;
        private System.Windows.Forms.ComboBox cmbSyncSec;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Panel panelMulti;
        private System.Windows.Forms.Panel panelMultiTop;
        private System.Windows.Forms.Panel panelMultiSearch;
        private System.Windows.Forms.Panel panelMultiFill;
        private System.Windows.Forms.ComboBox cmbSec;
        private System.Windows.Forms.Button btnNextFrame_MultiCam;
        private System.Windows.Forms.Button btnNextFrame_SingleCam;
        private System.Windows.Forms.Panel panelSyncBottom;

        /// <summary>
        /// Display text and number pair bound to the ISO length combos. DisplayMem and ValueMem are
        /// looked up by name through DisplayMember and ValueMember, so renaming either property
        /// breaks the binding without any compile error.
        /// </summary>
        private class IsoMin
        {
            private int iValue;
            private string strDisplay;

            public string DisplayMem
            {
                get { return strDisplay; }
            }

            public int ValueMem
            {
                get { return iValue; }
            }

            public IsoMin(string pstrDisplayMem, int piValueMem)
            {
                strDisplay = pstrDisplayMem;
                iValue = piValueMem;
            }
        }

        #region To Change Theme color
        /// <summary>
        /// Themes set through THEME; each value is also passed to every view as a short.
        /// </summary>
        public enum ThemeColor
        {
            None = 0,
            SteelGray = 1,
            AquaBlue = 2,
            Charcoal = 3
        }
        
        private ThemeColor enumTheme = ThemeColor.SteelGray;

        /// <summary>
        /// Sets the text colour of labels in the sync top bar, both ISO group boxes and the search
        /// panel, of buttons in the per-camera play controls, and of a few named controls. Controls
        /// are matched by their exact runtime type name, so a subclass such as LinkLabel keeps its
        /// colour. Any exception is shown in a message box together with its stack trace.
        /// </summary>
        private void changeForeColor(Color pColor)
        {
            try
            {
                foreach (Control lblControl in panelSyncTop.Controls)
                {
                    if (lblControl.GetType().ToString().Equals("System.Windows.Forms.Label"))
                    {
                        lblControl.ForeColor = pColor;
                    }
                }
                lblSyncCamera.ForeColor = pColor;
                btnSyncViewSnapShots.ForeColor = pColor;
                foreach (Control lblControl in grpBoxSyncExportISO.Controls)
                {
                    if (lblControl.GetType().ToString().Equals("System.Windows.Forms.Label"))
                    {
                        lblControl.ForeColor = pColor;
                    }

                }

                btnSyncGo.ForeColor = pColor;
                foreach (Control lblControl in panelMultiSearch.Controls)
                {
                    if (lblControl.GetType().ToString().Equals("System.Windows.Forms.Label"))
                    {
                        lblControl.ForeColor = pColor;
                    }
                }
                foreach (Control btnControl in panelPlayControls.Controls)
                {
                    if (btnControl.GetType().ToString().Equals("System.Windows.Forms.Button"))
                    {
                        btnControl.ForeColor = pColor;
                    }
                }
                lblSpeed.ForeColor = pColor;
                lblCamera.ForeColor = pColor;
                foreach (Control lblControl in grpBoxExportISO.Controls)
                {
                    if (lblControl.GetType().ToString().Equals("System.Windows.Forms.Label"))
                    {
                        lblControl.ForeColor = pColor;
                    }
                    
                }
                btnGo.ForeColor = pColor;
                btnHide.ForeColor = pColor;
            }
            catch (Exception ex)
            {
                showError(ex.Message + "\n" + ex.StackTrace);
            }
        }

        /// <summary>
        /// Swaps the play, pause, stop, reverse, forward and ISO images between the black and white
        /// icon sets, then sets the text colour of the buttons in the sync top bar. Only a colour
        /// equal to Color.Black picks the black set; Color.Equals also compares named-colour state,
        /// so a black built with FromArgb gets the white icons.
        /// </summary>
        private void changeButtonForeColor(Color pColor)
        {
            if (pColor.Equals(System.Drawing.Color.Black))
            {
                btnPlay.Image = imgListIcons.Images[PLAYBLACK];
                btnPause.Image = imgListIcons.Images[PAUSEBLACK];
                btnStop.Image = imgListIcons.Images[STOPBLACK];
                btnReverse.Image = imgListIcons.Images[REVERSEBLACK];
                btnForward.Image = imgListIcons.Images[FORWARDBLACK];
                btnISO.Image = imgListIcons.Images[ISOBLACK];

                btnSyncPlay.Image = imgListIcons.Images[PLAYBLACK];
                btnSyncPause.Image = imgListIcons.Images[PAUSEBLACK];
                btnSyncStop.Image = imgListIcons.Images[STOPBLACK];
                btnSyncReverse.Image = imgListIcons.Images[REVERSEBLACK];
                btnSyncForward.Image = imgListIcons.Images[FORWARDBLACK];
            }
            else
            {
                btnPlay.Image = imgListIcons.Images[PLAYWHITE];
                btnPause.Image = imgListIcons.Images[PAUSEWHITE];
                btnStop.Image = imgListIcons.Images[STOPWHITE];
                btnReverse.Image = imgListIcons.Images[REVERSEWHITE];
                btnForward.Image = imgListIcons.Images[FORWARDWHITE];
                btnISO.Image = imgListIcons.Images[ISOWHITE];

                btnSyncPlay.Image = imgListIcons.Images[PLAYWHITE];
                btnSyncPause.Image = imgListIcons.Images[PAUSEWHITE];
                btnSyncStop.Image = imgListIcons.Images[STOPWHITE];
                btnSyncReverse.Image = imgListIcons.Images[REVERSEWHITE];
                btnSyncForward.Image = imgListIcons.Images[FORWARDWHITE];
            }
            foreach (Control btnControl in panelSyncTop.Controls)
            {
                if (btnControl.GetType().ToString().Equals("System.Windows.Forms.Button"))
                {
                    btnControl.ForeColor = pColor;
                }
            }
        }

        /// <summary>
        /// Setting applies the control's back colour, which SyncPlayback_BackColorChanged copies to
        /// the sync bar, then the text and icon colours, then pushes the theme number to each view.
        /// A value outside the four cases skips the colouring but is still pushed to the views and
        /// stored.
        /// </summary>
        public ThemeColor THEME
        {
            get
            {
                return enumTheme;
            }
            set
            {
                switch (value)
                {
                    case ThemeColor.None:
                        BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Control);
                        changeForeColor(System.Drawing.Color.Black);
                        changeButtonForeColor(System.Drawing.Color.Black);
                        break;
                    case ThemeColor.SteelGray:
                        BackColor = System.Drawing.Color.Gray;
                        changeForeColor(System.Drawing.Color.White);
                        changeButtonForeColor(System.Drawing.Color.Black);
                        break;
                    case ThemeColor.AquaBlue:
                        BackColor = System.Drawing.Color.FromArgb(192, 192, 255);
                        changeForeColor(System.Drawing.Color.Black);
                        changeButtonForeColor(System.Drawing.Color.Black);
                        break;
                    case ThemeColor.Charcoal:
                        BackColor = System.Drawing.Color.FromArgb(64, 64, 64);
                        changeForeColor(System.Drawing.Color.White);
                        changeButtonForeColor(System.Drawing.Color.Black);
                        break;
                }
                setThemeinPlayer((short)value);
                enumTheme = value;
            }
        }
        #endregion
        #endregion

        #region Properties
        [Category("Custom"), Description("Total Number of Cameras in the Control"), DefaultValue(typeof(NoOfCam), "None")]
        public bool IsExportMode
        {
            get { return mbIsExportMode; }
            set { mbIsExportMode = value; }
        }

        /// <summary>
        /// Setting stores the count and rebuilds the layout in the current mode through
        /// createLayout; the enum's numeric value is the number of views. createLayout may replace
        /// the stored value again, as it does for 9 or 16 views in sync mode.
        /// </summary>
        [Category("Custom"), Description("Total Number of Cameras in the Control"), DefaultValue(typeof(NoOfCam), "None")]
        public NoOfCam TotalCameras
        {
            get { return enumTotalCamera; }
            set
            {
                enumTotalCamera = value;
                createLayout((short)value, IsSyncPlayback);
            }
        }

        /// <summary>
        /// Setting shows the matching bar, hides the other and recomputes DRAW_HEIGHT as the
        /// control height minus the visible bar; DRAW_WIDTH is left for drawVideoControl. No views
        /// are moved here, so callers rebuild or redraw afterwards. Example: a 360-pixel-high
        /// control with the 129-pixel sync bar leaves 231 pixels for views.
        /// </summary>
        public bool IsSyncPlayback
        {
            get { return bSyncPlayback; }
            set
            {
                bSyncPlayback = value;
                if (bSyncPlayback.Equals(false))
                {
                    panelMulti.Visible = true;
                    panelSyncBottom.Visible = false;
                    DRAW_HEIGHT = this.Height - panelMulti.Height;
                }
                else
                {
                    panelSyncBottom.Visible = true;
                    panelMulti.Visible = false;
                    DRAW_HEIGHT = this.Height - panelSyncBottom.Height;
                }
            }
        }

        public bool InstPlayback
        {
            get { return bInstPlayback; }
            set { bInstPlayback = value; }
        }

        /// <summary>
        /// Sync-mode transport state. The switch reads the stored mode before the final assignment
        /// replaces it, so each branch acts only on a real change: Play only resumes from Pause and
        /// Pause only acts from Play, while Stop always runs.
        /// </summary>
        public Mode PlayMode
        {
            get { return enumSyncPlayMode; }
            set
            {
                switch (value)
                {
                    case Mode.Play:
                        if (PlayMode.Equals(Mode.Pause))
                        {
                            // Resuming first forces Forward, which through PlayDirection restarts
                            // reversed views at SPEED, and resets the sync speed combo to "1 X",
                            // whose change handler sends a normal-speed Search to each view; then
                            // each view gets Play at normal speed.
                            for (short i = FIRSTCAM; i < (short)TotalCameras; i++)
                            {
                                if (PlayDirection.Equals(Direction.Reverse))
                                {
                                    PlayDirection = Direction.Forward;
                                }
                                cmbSyncSpeed.SelectedIndex = NORMAL + 1;
                                camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Play, CommonLib.PlaybackSpeed.SpeedNormal);
                            }
                            if (IsSyncPlayback)
                            {
                                btnSyncPause.Enabled = true;
                                btnSyncPlay.Enabled = false;
                            }
                        }
                        break;

                    case Mode.Pause:
                        // Pausing from Play swaps the sync Play and Pause enabling and sends Pause
                        // to every view.
                        if (PlayMode.Equals(Mode.Play))
                        {
                            if (IsSyncPlayback)
                            {
                                btnSyncPause.Enabled = false;
                                btnSyncPlay.Enabled = true;
                            }
                            for (short i = FIRSTCAM; i < (short)TotalCameras; i++)
                            {
                                camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal);
                            }
                        }
                        break;

                    case Mode.Stop:
                        // Stop clears each slot's request flag, lowers TotalRequestedVideo without
                        // going below zero and stops each view. All three sync transport buttons
                        // are disabled, so only a new search starts playback again.
                        for (short i = FIRSTCAM; i < (short)TotalCameras; i++)
                        {
                            requestVideoArray[i] = false;
                            if (TotalRequestedVideo > 0) TotalRequestedVideo--;
                            camViewArray[i].stopVideo();
                        }
                        btnSyncPlay.Enabled = false;
                        btnSyncPause.Enabled = false;
                        btnSyncStop.Enabled = false;
                        break;
                }
                enumSyncPlayMode = value;
            }
        }

        /// <summary>
        /// Reads one slot's mode; index must be below the size createLayout gave enumPlayMode.
        /// </summary>
        public Mode GetPlayMode(int index)
        {
            return enumPlayMode[index];
        }

        /// <summary>
        /// Per-slot counterpart of PlayMode for per-camera playback: each case compares with the
        /// slot's stored mode before the last line overwrites it. Play and Pause toggle whichever
        /// button pair belongs to the current bar. Stop clears the slot's request flag, lowers
        /// TotalRequestedVideo and stops the view whatever its mode was.
        /// </summary>
        public void SetPlayMode(int index, Mode value)
        {
            switch (value)
            {
                case Mode.Play:
                    if (GetPlayMode(index).Equals(Mode.Pause))
                    {
                        if (PlayDirection.Equals(Direction.Reverse))
                        {
                            PlayDirection = Direction.Forward;
                        }
                        // When this changes the selected index it fires
                        // cmbSpeed_SelectedIndexChanged, which sends a normal-speed Search to
                        // every slot, not only this one.
                        cmbSpeed.SelectedIndex = NORMAL + 1;
                        camViewArray[index].issuePlaybackCommand(CommonLib.PlaybackCmd.Play, CommonLib.PlaybackSpeed.SpeedNormal);
                        if (IsSyncPlayback)
                        {
                            btnSyncPause.Enabled = true;
                            btnSyncPlay.Enabled = false;
                        }
                        else
                        {
                            btnPause.Enabled = true;
                            btnPlay.Enabled = false;
                        }
                    }
                    break;

                case Mode.Pause:
                    if (GetPlayMode(index).Equals(Mode.Play))
                    {
                        if (IsSyncPlayback)
                        {
                            btnSyncPause.Enabled = false;
                            btnSyncPlay.Enabled = true;
                        }
                        else
                        {
                            btnPause.Enabled = false;
                            btnPlay.Enabled = true;
                        }
                        camViewArray[index].issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal);
                    }
                    break;

                case Mode.Stop:
                    requestVideoArray[index] = false;
                    TotalRequestedVideo--;
                    camViewArray[index].stopVideo();
                    break;
            }
            enumPlayMode[index] = value;
        }

        /// <summary>
        /// Changing direction restarts every view with Play or PlayReverse; the command speed is
        /// whichever CommonLib.PlaybackSpeed member has SPEED's number. Both the sync and
        /// per-camera direction buttons are flipped so only the opposite direction can be clicked.
        /// Setting the current direction again sends nothing.
        /// </summary>
        public Direction PlayDirection
        {
            get { return enumPlayDir; }
            set
            {
                switch (value)
                {
                    case Direction.Forward:
                        if (PlayDirection.Equals(Direction.Reverse))
                        {
                            for (short i = FIRSTCAM; i < (short)TotalCameras; i++)
                            {
                                camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Play, (CommonLib.PlaybackSpeed)SPEED);
                            }
                            btnSyncForward.Enabled = false;
                            btnSyncReverse.Enabled = true;
                            btnForward.Enabled = false;
                            btnReverse.Enabled = true;
                        }
                        break;

                    case Direction.Reverse:
                        if (PlayDirection.Equals(Direction.Forward))
                        {
                            for (short i = FIRSTCAM; i < (short)TotalCameras; i++)
                            {
                                camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.PlayReverse, (CommonLib.PlaybackSpeed)SPEED);
                            }
                            btnSyncReverse.Enabled = false;
                            btnSyncForward.Enabled = true;
                            btnReverse.Enabled = false;
                            btnForward.Enabled = true;
                        }
                        break;
                }
                enumPlayDir = value;
            }
        }

        /// <summary>
        /// Margin in pixels used by findSize and the grid methods; a change takes effect on the
        /// next layout or resize.
        /// </summary>
        [DefaultValue(3), Category("Custom"), Description("Clearance Value while drawing the Control")]
        public short CLEARANCE
        {
            get { return siClearance; }
            set { siClearance = value; }
        }

        public bool APPLY_ALL
        {
            get { return bApplyAll; }
            set { bApplyAll = value; }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// The designer controls are built first because everything after reads them. camViewArray
        /// is created with this control as its host and its events are routed to the handlers
        /// below. The drawing area starts from the sync bar because bSyncPlayback defaults to true.
        /// </summary>
        public SyncPlayback()
		{
			InitializeComponent();
            // CheckForIllegalCrossThreadCalls is static, so this turns off cross-thread checking
            // for every control in the process, not only this one.
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = false;
            camViewArray = new CamControlArray(this);
            DRAW_WIDTH = this.Width;
            DRAW_HEIGHT = this.Height - panelSyncBottom.Height;
            camViewArray.OnFinDisplayingSec += new PelneMex.VideoControls.CamControlArray.FinDisplayingSecHandler(this.CamControlArray_FinDisplayingSec);
            camViewArray.OnSlotDragEnter += new PelneMex.VideoControls.CamControlArray.SlotDragHandler(this.CamControlArray_DragEnter);
            camViewArray.OnSlotDragDrop += new PelneMex.VideoControls.CamControlArray.SlotDragHandler(this.CamControlArray_DragDrop);
            camViewArray.StrPbControl_MouseDown += new EventHandler(this.CamControlArray_StrPbCtrl_MouseDown);
            // The hour, minute and second combos list "00" upward, so an item's index equals its
            // value; later code builds times straight from SelectedIndex.
            cmbSyncHour.SelectedIndex = DateTime.Now.Hour;
            cmbSyncMin.SelectedIndex = DateTime.Now.Minute;
            cmbSyncSec.SelectedIndex = DateTime.Now.Second;
            lblSyncStartAt.Text = "Starting at: " + dtSyncStartDate.Value.ToString();
            cmSyncMinIso.SelectedIndex = 0;

            cmbHour.SelectedIndex = DateTime.Now.Hour;
            cmbMin.SelectedIndex = DateTime.Now.Minute;
            cmbSec.SelectedIndex = DateTime.Now.Second;
            lblStartAt.Text = "Starting at: " + dtTimePickStartDate.Value.ToString();
            cmMinIso.SelectedIndex = 0;
            // Selecting "1 X" fires changeSpeed, which sets SPEED to NORMAL; with no views yet, no
            // commands are sent.
            cmbSpeed.SelectedIndex = NORMAL + 1;
            cmbSyncSpeed.SelectedIndex = NORMAL + 1;
            // The array must be filled before it is bound; binding makes both length combos show
            // its 14 entries in place of the items the designer added.
            createIsoMinArray();
            //Bind IsoMin array with combobox
            cmMinIso.DataSource = objIsoMin;
            cmMinIso.DisplayMember = "DisplayMem";
            cmMinIso.ValueMember = "ValueMem";

            cmSyncMinIso.DataSource = objIsoMin;
            cmSyncMinIso.DisplayMember = "DisplayMem";
            cmSyncMinIso.ValueMember = "ValueMem";
        }
        #endregion

        #region Event Handling

        #region Fires when the mouse enters Camera Control

        public delegate void camControlFinDispSecHandler(short psiSlotNo, bool value1);
        [Category("Custom"), Description("Fires when the mouse enters Camera Control")]
        public event camControlFinDispSecHandler camControlFinDispSec;
        protected virtual void OncamControlFinDispSec(short nSlotNo, bool value1)
        {
            if (this.camControlFinDispSec != null)
            {
                camControlFinDispSec(nSlotNo, value1);
            }
        }
        #endregion

        #region Fires when Drag Enters in a video Control.
        public delegate void playBackDragEnterHandler(int iSlotNo, Object sender, DragEventArgs e);
        [Category("Custom"), Description("Fires when Drag Enters in a playBack Control.")]
        public event playBackDragEnterHandler playBackDragEnter;
        protected virtual void OnplayBackDragEnter(int iSlotNo, Object sender, DragEventArgs e)
        {
            if (this.playBackDragEnter != null)
            {
                playBackDragEnter(iSlotNo, sender, e);
            }
        }
        #endregion
        #region Fires when Drag and Dropped in a video Control.
        public delegate void playBackDragDropHandler(int iSlotNo, Object sender, DragEventArgs e);
        [Category("Custom"), Description("Fires when Drag and Dropped in a playBack Control.")]
        public event playBackDragDropHandler playBackDragDrop;
        protected virtual void OnplayBackDragDrop(int iSlotNo, Object sender, DragEventArgs e)
        {
            if (this.playBackDragDrop != null)
            {
                playBackDragDrop(iSlotNo, sender, e);
            }
        }
        #endregion

        #region Fires when Mouse Down in Playback Control.
        public delegate void camControlStrPbCtrlMouseDownHandler(int iSlotNo);
        public event camControlStrPbCtrlMouseDownHandler camControlMouseDown;
        protected virtual void OncamControlMouseDown(int nSlotNo)
        {
            if (this.camControlMouseDown != null)
            {
                camControlMouseDown(nSlotNo);
            }
        }

        #endregion
        /// <summary>
        /// The view array passes the slot number as a string in sender. Selecting that entry in
        /// lbCameras highlights the view through lbCameras_SelectedIndexChanged before subscribers
        /// hear of the click. A non-numeric sender or an index past the list end is logged, and the
        /// event is then not raised.
        /// </summary>
        private void CamControlArray_StrPbCtrl_MouseDown(Object sender, EventArgs e)
        {
            try
            {
                lbCameras.SelectedIndex = int.Parse((string)sender);
                OncamControlMouseDown(int.Parse((string)sender));
            }
            catch (Exception ex)
            {
                logError("CamControlArray_StrPbCtrl_MouseDown", ex);
            }
        }
        /// <summary>
        /// Runs when a view finishes showing a second and keeps all views in step. Each call adds
        /// one to FinDispSecCount and returns while the count is below TotalRequestedVideo; the
        /// call that reaches it runs the loop out, resets the count and asks every view for its
        /// next second. Example with two requested slots: the first call makes the count 1 and
        /// returns; the second makes it 2, then 3 at the next requested slot, resets to 0 and
        /// advances both. With no slot requested, every call advances at once.
        /// </summary>
        private void CamControlArray_FinDisplayingSec(string sender, DateTime value1)
        {
            // The lock keeps calls arriving from different views from interleaving their updates
            // to the count; the views are advanced after the lock is released.
            lock (this)
            {
                for (int i = 0; i < camViewArray.Count; i++)
                {
                    if (requestVideoArray[i].Equals(true))
                    {
                        FinDispSecCount++;
                        if (FinDispSecCount < TotalRequestedVideo) return;
                    }
                }
                FinDispSecCount = 0;
            }
            for (int i = 0; i < camViewArray.Count; i++)
            {
                camViewArray[i].showNextSecond();
            }
        }
        /// <summary>
        /// Drag events from a view arrive with a short slot number and are re-raised through
        /// playBackDragEnter and playBackDragDrop with the slot as int.
        /// </summary>
        private void CamControlArray_DragEnter(short pnSlotNo, Object sender, DragEventArgs e)
        {
            OnplayBackDragEnter(pnSlotNo, sender, e);
        }
        private void CamControlArray_DragDrop(short pnSlotNo, Object sender, DragEventArgs e)
        {
            OnplayBackDragDrop(pnSlotNo, sender, e);
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Disposes only the designer components; the views in camViewArray are disposed through
        /// DisposeAll.
        /// </summary>
        protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SyncPlayback));
            this.panelSyncTop = new System.Windows.Forms.Panel();
            this.btnNextFrame_MultiCam = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.cmbSyncSec = new System.Windows.Forms.ComboBox();
            this.cmbSyncSpeed = new System.Windows.Forms.ComboBox();
            this.btnSyncForward = new System.Windows.Forms.Button();
            this.btnSyncReverse = new System.Windows.Forms.Button();
            this.lblSyncSpeed = new System.Windows.Forms.Label();
            this.lblColon1 = new System.Windows.Forms.Label();
            this.cmbSyncMin = new System.Windows.Forms.ComboBox();
            this.lblSyncFrom = new System.Windows.Forms.Label();
            this.lblSyncDay = new System.Windows.Forms.Label();
            this.cmbSyncHour = new System.Windows.Forms.ComboBox();
            this.btnSyncStop = new System.Windows.Forms.Button();
            this.btnSyncPause = new System.Windows.Forms.Button();
            this.btnSyncPlay = new System.Windows.Forms.Button();
            this.btnSyncSearch = new System.Windows.Forms.Button();
            this.dtSyncStartDate = new System.Windows.Forms.DateTimePicker();
            this.lblSyncCamera = new System.Windows.Forms.Label();
            this.grpBoxSyncExportISO = new System.Windows.Forms.GroupBox();
            this.btnSyncGo = new System.Windows.Forms.Button();
            this.lblColon = new System.Windows.Forms.Label();
            this.cmbSyncMinIso = new System.Windows.Forms.ComboBox();
            this.cmbSyncHourIso = new System.Windows.Forms.ComboBox();
            this.lblSyncStartAt = new System.Windows.Forms.Label();
            this.cmSyncMinIso = new System.Windows.Forms.ComboBox();
            this.lblExport = new System.Windows.Forms.Label();
            this.toolTipPB = new System.Windows.Forms.ToolTip(this.components);
            this.btnSyncViewSnapShots = new System.Windows.Forms.Button();
            this.btnHide = new System.Windows.Forms.Button();
            this.btnGo = new System.Windows.Forms.Button();
            this.cmbMinIso = new System.Windows.Forms.ComboBox();
            this.cmbHourIso = new System.Windows.Forms.ComboBox();
            this.cmMinIso = new System.Windows.Forms.ComboBox();
            this.btnPlay = new System.Windows.Forms.Button();
            this.btnPause = new System.Windows.Forms.Button();
            this.btnForward = new System.Windows.Forms.Button();
            this.btnReverse = new System.Windows.Forms.Button();
            this.btnStop = new System.Windows.Forms.Button();
            this.btnViewSnapShots = new System.Windows.Forms.Button();
            this.btnISO = new System.Windows.Forms.Button();
            this.cmbSpeed = new System.Windows.Forms.ComboBox();
            this.btnSearch = new System.Windows.Forms.Button();
            this.cmbMin = new System.Windows.Forms.ComboBox();
            this.cmbHour = new System.Windows.Forms.ComboBox();
            this.cmbSec = new System.Windows.Forms.ComboBox();
            this.btnNextFrame_SingleCam = new System.Windows.Forms.Button();
            this.panelSyncFill = new System.Windows.Forms.Panel();
            this.lbSyncCameras = new System.Windows.Forms.ListBox();
            this.panelSyncBottom = new System.Windows.Forms.Panel();
            this.panelMulti = new System.Windows.Forms.Panel();
            this.panelMultiFill = new System.Windows.Forms.Panel();
            this.lnklblApply = new System.Windows.Forms.LinkLabel();
            this.lbCameras = new System.Windows.Forms.ListBox();
            this.lblCamera = new System.Windows.Forms.Label();
            this.grpBoxExportISO = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.lblStartAt = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.panelMultiTop = new System.Windows.Forms.Panel();
            this.panelMultiSearch = new System.Windows.Forms.Panel();
            this.label5 = new System.Windows.Forms.Label();
            this.lblFrom = new System.Windows.Forms.Label();
            this.lblDay = new System.Windows.Forms.Label();
            this.dtTimePickStartDate = new System.Windows.Forms.DateTimePicker();
            this.label3 = new System.Windows.Forms.Label();
            this.panelPlayControls = new System.Windows.Forms.Panel();
            this.lblSpeed = new System.Windows.Forms.Label();
            this.imgListIcons = new System.Windows.Forms.ImageList(this.components);
            this.panelSyncTop.SuspendLayout();
            this.grpBoxSyncExportISO.SuspendLayout();
            this.panelSyncFill.SuspendLayout();
            this.panelSyncBottom.SuspendLayout();
            this.panelMulti.SuspendLayout();
            this.panelMultiFill.SuspendLayout();
            this.grpBoxExportISO.SuspendLayout();
            this.panelMultiTop.SuspendLayout();
            this.panelMultiSearch.SuspendLayout();
            this.panelPlayControls.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelSyncTop
            // 
            this.panelSyncTop.BackColor = System.Drawing.Color.Transparent;
            this.panelSyncTop.Controls.Add(this.btnNextFrame_MultiCam);
            this.panelSyncTop.Controls.Add(this.label4);
            this.panelSyncTop.Controls.Add(this.cmbSyncSec);
            this.panelSyncTop.Controls.Add(this.cmbSyncSpeed);
            this.panelSyncTop.Controls.Add(this.btnSyncForward);
            this.panelSyncTop.Controls.Add(this.btnSyncReverse);
            this.panelSyncTop.Controls.Add(this.lblSyncSpeed);
            this.panelSyncTop.Controls.Add(this.lblColon1);
            this.panelSyncTop.Controls.Add(this.cmbSyncMin);
            this.panelSyncTop.Controls.Add(this.lblSyncFrom);
            this.panelSyncTop.Controls.Add(this.lblSyncDay);
            this.panelSyncTop.Controls.Add(this.cmbSyncHour);
            this.panelSyncTop.Controls.Add(this.btnSyncStop);
            this.panelSyncTop.Controls.Add(this.btnSyncPause);
            this.panelSyncTop.Controls.Add(this.btnSyncPlay);
            this.panelSyncTop.Controls.Add(this.btnSyncSearch);
            this.panelSyncTop.Controls.Add(this.dtSyncStartDate);
            this.panelSyncTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelSyncTop.Location = new System.Drawing.Point(0, 0);
            this.panelSyncTop.Name = "panelSyncTop";
            this.panelSyncTop.Size = new System.Drawing.Size(792, 48);
            this.panelSyncTop.TabIndex = 0;
            // 
            // btnNextFrame_MultiCam
            // 
            this.btnNextFrame_MultiCam.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnNextFrame_MultiCam.BackColor = System.Drawing.SystemColors.Control;
            this.btnNextFrame_MultiCam.Enabled = false;
            this.btnNextFrame_MultiCam.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnNextFrame_MultiCam.Image = ((System.Drawing.Image)(resources.GetObject("btnNextFrame_MultiCam.Image")));
            this.btnNextFrame_MultiCam.Location = new System.Drawing.Point(552, 16);
            this.btnNextFrame_MultiCam.Name = "btnNextFrame_MultiCam";
            this.btnNextFrame_MultiCam.Size = new System.Drawing.Size(24, 24);
            this.btnNextFrame_MultiCam.TabIndex = 21;
            this.toolTipPB.SetToolTip(this.btnNextFrame_MultiCam, "Move To Next Frame");
            this.btnNextFrame_MultiCam.UseVisualStyleBackColor = false;
            this.btnNextFrame_MultiCam.Visible = false;
            this.btnNextFrame_MultiCam.Click += new System.EventHandler(this.btnNextFrame_Click);
            // 
            // label4
            // 
            this.label4.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.label4.BackColor = System.Drawing.Color.Transparent;
            this.label4.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.ForeColor = System.Drawing.Color.Black;
            this.label4.Location = new System.Drawing.Point(300, 16);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(8, 16);
            this.label4.TabIndex = 20;
            this.label4.Text = ":";
            // 
            // cmbSyncSec
            // 
            this.cmbSyncSec.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbSyncSec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSyncSec.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSyncSec.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23",
            "24",
            "25",
            "26",
            "27",
            "28",
            "29",
            "30",
            "31",
            "32",
            "33",
            "34",
            "35",
            "36",
            "37",
            "38",
            "39",
            "40",
            "41",
            "42",
            "43",
            "44",
            "45",
            "46",
            "47",
            "48",
            "49",
            "50",
            "51",
            "52",
            "53",
            "54",
            "55",
            "56",
            "57",
            "58",
            "59"});
            this.cmbSyncSec.Location = new System.Drawing.Point(308, 16);
            this.cmbSyncSec.Name = "cmbSyncSec";
            this.cmbSyncSec.Size = new System.Drawing.Size(40, 22);
            this.cmbSyncSec.TabIndex = 19;
            this.toolTipPB.SetToolTip(this.cmbSyncSec, "Start Seconds");
            // 
            // cmbSyncSpeed
            // 
            this.cmbSyncSpeed.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbSyncSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSyncSpeed.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSyncSpeed.Items.AddRange(new object[] {
            ".5 X",
            "1 X",
            "2 X",
            "3 X",
            "4 X"});
            this.cmbSyncSpeed.Location = new System.Drawing.Point(584, 17);
            this.cmbSyncSpeed.Name = "cmbSyncSpeed";
            this.cmbSyncSpeed.Size = new System.Drawing.Size(48, 22);
            this.cmbSyncSpeed.TabIndex = 18;
            this.toolTipPB.SetToolTip(this.cmbSyncSpeed, "Speed");
            this.cmbSyncSpeed.SelectedIndexChanged += new System.EventHandler(this.cmbSyncSpeed_SelectedIndexChanged);
            // 
            // btnSyncForward
            // 
            this.btnSyncForward.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnSyncForward.BackColor = System.Drawing.SystemColors.Control;
            this.btnSyncForward.Enabled = false;
            this.btnSyncForward.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSyncForward.Image = ((System.Drawing.Image)(resources.GetObject("btnSyncForward.Image")));
            this.btnSyncForward.Location = new System.Drawing.Point(526, 16);
            this.btnSyncForward.Name = "btnSyncForward";
            this.btnSyncForward.Size = new System.Drawing.Size(26, 24);
            this.btnSyncForward.TabIndex = 16;
            this.toolTipPB.SetToolTip(this.btnSyncForward, "Forward");
            this.btnSyncForward.UseVisualStyleBackColor = false;
            this.btnSyncForward.Click += new System.EventHandler(this.btnSyncForward_Click);
            // 
            // btnSyncReverse
            // 
            this.btnSyncReverse.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnSyncReverse.BackColor = System.Drawing.SystemColors.Control;
            this.btnSyncReverse.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSyncReverse.Image = ((System.Drawing.Image)(resources.GetObject("btnSyncReverse.Image")));
            this.btnSyncReverse.Location = new System.Drawing.Point(500, 16);
            this.btnSyncReverse.Name = "btnSyncReverse";
            this.btnSyncReverse.Size = new System.Drawing.Size(26, 24);
            this.btnSyncReverse.TabIndex = 15;
            this.toolTipPB.SetToolTip(this.btnSyncReverse, "Reverse");
            this.btnSyncReverse.UseVisualStyleBackColor = false;
            this.btnSyncReverse.Click += new System.EventHandler(this.btnSyncReverse_Click);
            // 
            // lblSyncSpeed
            // 
            this.lblSyncSpeed.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblSyncSpeed.BackColor = System.Drawing.Color.Transparent;
            this.lblSyncSpeed.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSyncSpeed.ForeColor = System.Drawing.Color.Black;
            this.lblSyncSpeed.Location = new System.Drawing.Point(582, 0);
            this.lblSyncSpeed.Name = "lblSyncSpeed";
            this.lblSyncSpeed.Size = new System.Drawing.Size(40, 16);
            this.lblSyncSpeed.TabIndex = 1;
            this.lblSyncSpeed.Text = "Speed: ";
            // 
            // lblColon1
            // 
            this.lblColon1.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblColon1.BackColor = System.Drawing.Color.Transparent;
            this.lblColon1.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblColon1.ForeColor = System.Drawing.Color.Black;
            this.lblColon1.Location = new System.Drawing.Point(252, 16);
            this.lblColon1.Name = "lblColon1";
            this.lblColon1.Size = new System.Drawing.Size(8, 16);
            this.lblColon1.TabIndex = 14;
            this.lblColon1.Text = ":";
            // 
            // cmbSyncMin
            // 
            this.cmbSyncMin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbSyncMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSyncMin.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSyncMin.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23",
            "24",
            "25",
            "26",
            "27",
            "28",
            "29",
            "30",
            "31",
            "32",
            "33",
            "34",
            "35",
            "36",
            "37",
            "38",
            "39",
            "40",
            "41",
            "42",
            "43",
            "44",
            "45",
            "46",
            "47",
            "48",
            "49",
            "50",
            "51",
            "52",
            "53",
            "54",
            "55",
            "56",
            "57",
            "58",
            "59"});
            this.cmbSyncMin.Location = new System.Drawing.Point(260, 16);
            this.cmbSyncMin.Name = "cmbSyncMin";
            this.cmbSyncMin.Size = new System.Drawing.Size(40, 22);
            this.cmbSyncMin.TabIndex = 2;
            this.toolTipPB.SetToolTip(this.cmbSyncMin, "Min");
            // 
            // lblSyncFrom
            // 
            this.lblSyncFrom.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblSyncFrom.BackColor = System.Drawing.Color.Transparent;
            this.lblSyncFrom.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSyncFrom.ForeColor = System.Drawing.Color.Black;
            this.lblSyncFrom.Location = new System.Drawing.Point(212, 0);
            this.lblSyncFrom.Name = "lblSyncFrom";
            this.lblSyncFrom.Size = new System.Drawing.Size(64, 16);
            this.lblSyncFrom.TabIndex = 12;
            this.lblSyncFrom.Text = "Start Time:";
            // 
            // lblSyncDay
            // 
            this.lblSyncDay.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblSyncDay.BackColor = System.Drawing.Color.Transparent;
            this.lblSyncDay.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSyncDay.ForeColor = System.Drawing.Color.Black;
            this.lblSyncDay.Location = new System.Drawing.Point(124, 0);
            this.lblSyncDay.Name = "lblSyncDay";
            this.lblSyncDay.Size = new System.Drawing.Size(32, 16);
            this.lblSyncDay.TabIndex = 11;
            this.lblSyncDay.Text = "Day:";
            // 
            // cmbSyncHour
            // 
            this.cmbSyncHour.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbSyncHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSyncHour.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSyncHour.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23"});
            this.cmbSyncHour.Location = new System.Drawing.Point(212, 16);
            this.cmbSyncHour.Name = "cmbSyncHour";
            this.cmbSyncHour.Size = new System.Drawing.Size(40, 22);
            this.cmbSyncHour.TabIndex = 1;
            this.toolTipPB.SetToolTip(this.cmbSyncHour, "Hour");
            // 
            // btnSyncStop
            // 
            this.btnSyncStop.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnSyncStop.BackColor = System.Drawing.SystemColors.Control;
            this.btnSyncStop.Enabled = false;
            this.btnSyncStop.Image = ((System.Drawing.Image)(resources.GetObject("btnSyncStop.Image")));
            this.btnSyncStop.Location = new System.Drawing.Point(476, 16);
            this.btnSyncStop.Name = "btnSyncStop";
            this.btnSyncStop.Size = new System.Drawing.Size(24, 24);
            this.btnSyncStop.TabIndex = 6;
            this.toolTipPB.SetToolTip(this.btnSyncStop, "Stop");
            this.btnSyncStop.UseVisualStyleBackColor = false;
            this.btnSyncStop.Click += new System.EventHandler(this.btnSyncStop_Click);
            // 
            // btnSyncPause
            // 
            this.btnSyncPause.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnSyncPause.BackColor = System.Drawing.SystemColors.Control;
            this.btnSyncPause.Enabled = false;
            this.btnSyncPause.Image = ((System.Drawing.Image)(resources.GetObject("btnSyncPause.Image")));
            this.btnSyncPause.Location = new System.Drawing.Point(452, 16);
            this.btnSyncPause.Name = "btnSyncPause";
            this.btnSyncPause.Size = new System.Drawing.Size(24, 24);
            this.btnSyncPause.TabIndex = 5;
            this.toolTipPB.SetToolTip(this.btnSyncPause, "Pause");
            this.btnSyncPause.UseVisualStyleBackColor = false;
            this.btnSyncPause.Click += new System.EventHandler(this.btnSyncPause_Click);
            // 
            // btnSyncPlay
            // 
            this.btnSyncPlay.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnSyncPlay.BackColor = System.Drawing.SystemColors.Control;
            this.btnSyncPlay.Enabled = false;
            this.btnSyncPlay.Image = ((System.Drawing.Image)(resources.GetObject("btnSyncPlay.Image")));
            this.btnSyncPlay.Location = new System.Drawing.Point(428, 16);
            this.btnSyncPlay.Name = "btnSyncPlay";
            this.btnSyncPlay.Size = new System.Drawing.Size(24, 24);
            this.btnSyncPlay.TabIndex = 4;
            this.toolTipPB.SetToolTip(this.btnSyncPlay, "Play");
            this.btnSyncPlay.UseVisualStyleBackColor = false;
            this.btnSyncPlay.Click += new System.EventHandler(this.btnSyncPlay_Click);
            // 
            // btnSyncSearch
            // 
            this.btnSyncSearch.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnSyncSearch.BackColor = System.Drawing.SystemColors.Control;
            this.btnSyncSearch.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSyncSearch.ForeColor = System.Drawing.Color.Black;
            this.btnSyncSearch.Image = ((System.Drawing.Image)(resources.GetObject("btnSyncSearch.Image")));
            this.btnSyncSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSyncSearch.Location = new System.Drawing.Point(364, 16);
            this.btnSyncSearch.Name = "btnSyncSearch";
            this.btnSyncSearch.Size = new System.Drawing.Size(64, 24);
            this.btnSyncSearch.TabIndex = 3;
            this.btnSyncSearch.Text = "Search";
            this.btnSyncSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.toolTipPB.SetToolTip(this.btnSyncSearch, "Search");
            this.btnSyncSearch.UseVisualStyleBackColor = false;
            this.btnSyncSearch.Click += new System.EventHandler(this.btnSyncSearch_Click);
            // 
            // dtSyncStartDate
            // 
            this.dtSyncStartDate.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.dtSyncStartDate.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.dtSyncStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtSyncStartDate.Location = new System.Drawing.Point(124, 16);
            this.dtSyncStartDate.Name = "dtSyncStartDate";
            this.dtSyncStartDate.Size = new System.Drawing.Size(80, 20);
            this.dtSyncStartDate.TabIndex = 0;
            this.dtSyncStartDate.ValueChanged += new System.EventHandler(this.dtSyncStartDate_ValueChanged);
            // 
            // lblSyncCamera
            // 
            this.lblSyncCamera.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblSyncCamera.BackColor = System.Drawing.Color.Transparent;
            this.lblSyncCamera.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSyncCamera.ForeColor = System.Drawing.Color.Black;
            this.lblSyncCamera.Location = new System.Drawing.Point(124, 0);
            this.lblSyncCamera.Name = "lblSyncCamera";
            this.lblSyncCamera.Size = new System.Drawing.Size(56, 16);
            this.lblSyncCamera.TabIndex = 8;
            this.lblSyncCamera.Text = "Cameras:";
            // 
            // grpBoxSyncExportISO
            // 
            this.grpBoxSyncExportISO.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.grpBoxSyncExportISO.Controls.Add(this.btnSyncGo);
            this.grpBoxSyncExportISO.Controls.Add(this.lblColon);
            this.grpBoxSyncExportISO.Controls.Add(this.cmbSyncMinIso);
            this.grpBoxSyncExportISO.Controls.Add(this.cmbSyncHourIso);
            this.grpBoxSyncExportISO.Controls.Add(this.lblSyncStartAt);
            this.grpBoxSyncExportISO.Controls.Add(this.cmSyncMinIso);
            this.grpBoxSyncExportISO.Controls.Add(this.lblExport);
            this.grpBoxSyncExportISO.Location = new System.Drawing.Point(352, 8);
            this.grpBoxSyncExportISO.Name = "grpBoxSyncExportISO";
            this.grpBoxSyncExportISO.Size = new System.Drawing.Size(320, 64);
            this.grpBoxSyncExportISO.TabIndex = 24;
            this.grpBoxSyncExportISO.TabStop = false;
            // 
            // btnSyncGo
            // 
            this.btnSyncGo.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnSyncGo.BackColor = System.Drawing.Color.Transparent;
            this.btnSyncGo.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSyncGo.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnSyncGo.Location = new System.Drawing.Point(283, 40);
            this.btnSyncGo.Name = "btnSyncGo";
            this.btnSyncGo.Size = new System.Drawing.Size(33, 19);
            this.btnSyncGo.TabIndex = 6;
            this.btnSyncGo.Text = "Go";
            this.toolTipPB.SetToolTip(this.btnSyncGo, "Create ISO");
            this.btnSyncGo.UseVisualStyleBackColor = false;
            this.btnSyncGo.Click += new System.EventHandler(this.btnSyncGo_Click);
            // 
            // lblColon
            // 
            this.lblColon.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblColon.BackColor = System.Drawing.Color.Transparent;
            this.lblColon.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblColon.ForeColor = System.Drawing.Color.Black;
            this.lblColon.Location = new System.Drawing.Point(227, 41);
            this.lblColon.Name = "lblColon";
            this.lblColon.Size = new System.Drawing.Size(8, 16);
            this.lblColon.TabIndex = 22;
            this.lblColon.Text = ":";
            // 
            // cmbSyncMinIso
            // 
            this.cmbSyncMinIso.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbSyncMinIso.BackColor = System.Drawing.Color.AliceBlue;
            this.cmbSyncMinIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSyncMinIso.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSyncMinIso.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23",
            "24",
            "25",
            "26",
            "27",
            "28",
            "29",
            "30",
            "31",
            "32",
            "33",
            "34",
            "35",
            "36",
            "37",
            "38",
            "39",
            "40",
            "41",
            "42",
            "43",
            "44",
            "45",
            "46",
            "47",
            "48",
            "49",
            "50",
            "51",
            "52",
            "53",
            "54",
            "55",
            "56",
            "57",
            "58",
            "59"});
            this.cmbSyncMinIso.Location = new System.Drawing.Point(235, 38);
            this.cmbSyncMinIso.Name = "cmbSyncMinIso";
            this.cmbSyncMinIso.Size = new System.Drawing.Size(40, 22);
            this.cmbSyncMinIso.TabIndex = 5;
            this.toolTipPB.SetToolTip(this.cmbSyncMinIso, "Min");
            // 
            // cmbSyncHourIso
            // 
            this.cmbSyncHourIso.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbSyncHourIso.BackColor = System.Drawing.Color.AliceBlue;
            this.cmbSyncHourIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSyncHourIso.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSyncHourIso.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23"});
            this.cmbSyncHourIso.Location = new System.Drawing.Point(187, 38);
            this.cmbSyncHourIso.Name = "cmbSyncHourIso";
            this.cmbSyncHourIso.Size = new System.Drawing.Size(40, 22);
            this.cmbSyncHourIso.TabIndex = 4;
            this.toolTipPB.SetToolTip(this.cmbSyncHourIso, "Hour");
            // 
            // lblSyncStartAt
            // 
            this.lblSyncStartAt.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblSyncStartAt.BackColor = System.Drawing.Color.Transparent;
            this.lblSyncStartAt.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSyncStartAt.ForeColor = System.Drawing.Color.Black;
            this.lblSyncStartAt.Location = new System.Drawing.Point(66, 40);
            this.lblSyncStartAt.Name = "lblSyncStartAt";
            this.lblSyncStartAt.Size = new System.Drawing.Size(124, 16);
            this.lblSyncStartAt.TabIndex = 19;
            this.lblSyncStartAt.Text = "Starting at:";
            // 
            // cmSyncMinIso
            // 
            this.cmSyncMinIso.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmSyncMinIso.BackColor = System.Drawing.Color.AliceBlue;
            this.cmSyncMinIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmSyncMinIso.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmSyncMinIso.Items.AddRange(new object[] {
            " 1 min",
            " 2 min",
            " 3 min ",
            " 4 min",
            " 5 min",
            "10 min",
            "15 min",
            "30 min",
            "45 min",
            "60 min",
            "75 min",
            "90 min",
            "120 min"});
            this.cmSyncMinIso.Location = new System.Drawing.Point(8, 38);
            this.cmSyncMinIso.Name = "cmSyncMinIso";
            this.cmSyncMinIso.Size = new System.Drawing.Size(56, 22);
            this.cmSyncMinIso.TabIndex = 3;
            this.toolTipPB.SetToolTip(this.cmSyncMinIso, "Total Minutes");
            // 
            // lblExport
            // 
            this.lblExport.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblExport.BackColor = System.Drawing.Color.Transparent;
            this.lblExport.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblExport.ForeColor = System.Drawing.Color.Black;
            this.lblExport.Location = new System.Drawing.Point(91, 8);
            this.lblExport.Name = "lblExport";
            this.lblExport.Size = new System.Drawing.Size(160, 24);
            this.lblExport.TabIndex = 9;
            this.lblExport.Text = "Export to ISO Image";
            // 
            // btnSyncViewSnapShots
            // 
            this.btnSyncViewSnapShots.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnSyncViewSnapShots.BackColor = System.Drawing.Color.Transparent;
            this.btnSyncViewSnapShots.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSyncViewSnapShots.ForeColor = System.Drawing.Color.Black;
            this.btnSyncViewSnapShots.Image = ((System.Drawing.Image)(resources.GetObject("btnSyncViewSnapShots.Image")));
            this.btnSyncViewSnapShots.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSyncViewSnapShots.Location = new System.Drawing.Point(252, 32);
            this.btnSyncViewSnapShots.Name = "btnSyncViewSnapShots";
            this.btnSyncViewSnapShots.Size = new System.Drawing.Size(88, 24);
            this.btnSyncViewSnapShots.TabIndex = 2;
            this.btnSyncViewSnapShots.Text = "Snapshots";
            this.btnSyncViewSnapShots.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.toolTipPB.SetToolTip(this.btnSyncViewSnapShots, "View Snapshots");
            this.btnSyncViewSnapShots.UseVisualStyleBackColor = false;
            this.btnSyncViewSnapShots.Click += new System.EventHandler(this.btnSyncViewSnapShots_Click);
            // 
            // btnHide
            // 
            this.btnHide.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHide.BackColor = System.Drawing.Color.Transparent;
            this.btnHide.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnHide.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnHide.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnHide.Location = new System.Drawing.Point(296, 0);
            this.btnHide.Name = "btnHide";
            this.btnHide.Size = new System.Drawing.Size(16, 16);
            this.btnHide.TabIndex = 28;
            this.btnHide.Text = "x";
            this.toolTipPB.SetToolTip(this.btnHide, "Hide");
            this.btnHide.UseVisualStyleBackColor = false;
            this.btnHide.Click += new System.EventHandler(this.btnHide_Click);
            // 
            // btnGo
            // 
            this.btnGo.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnGo.BackColor = System.Drawing.Color.Transparent;
            this.btnGo.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnGo.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnGo.Location = new System.Drawing.Point(284, 32);
            this.btnGo.Name = "btnGo";
            this.btnGo.Size = new System.Drawing.Size(29, 19);
            this.btnGo.TabIndex = 6;
            this.btnGo.Text = "Go";
            this.toolTipPB.SetToolTip(this.btnGo, "Create ISO");
            this.btnGo.UseVisualStyleBackColor = false;
            this.btnGo.Click += new System.EventHandler(this.btnGo_Click);
            // 
            // cmbMinIso
            // 
            this.cmbMinIso.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbMinIso.BackColor = System.Drawing.Color.White;
            this.cmbMinIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbMinIso.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbMinIso.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23",
            "24",
            "25",
            "26",
            "27",
            "28",
            "29",
            "30",
            "31",
            "32",
            "33",
            "34",
            "35",
            "36",
            "37",
            "38",
            "39",
            "40",
            "41",
            "42",
            "43",
            "44",
            "45",
            "46",
            "47",
            "48",
            "49",
            "50",
            "51",
            "52",
            "53",
            "54",
            "55",
            "56",
            "57",
            "58",
            "59"});
            this.cmbMinIso.Location = new System.Drawing.Point(228, 32);
            this.cmbMinIso.Name = "cmbMinIso";
            this.cmbMinIso.Size = new System.Drawing.Size(40, 22);
            this.cmbMinIso.TabIndex = 5;
            this.toolTipPB.SetToolTip(this.cmbMinIso, "Min");
            // 
            // cmbHourIso
            // 
            this.cmbHourIso.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbHourIso.BackColor = System.Drawing.Color.White;
            this.cmbHourIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbHourIso.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbHourIso.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23"});
            this.cmbHourIso.Location = new System.Drawing.Point(180, 32);
            this.cmbHourIso.Name = "cmbHourIso";
            this.cmbHourIso.Size = new System.Drawing.Size(40, 22);
            this.cmbHourIso.TabIndex = 4;
            this.toolTipPB.SetToolTip(this.cmbHourIso, "Hour");
            // 
            // cmMinIso
            // 
            this.cmMinIso.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmMinIso.BackColor = System.Drawing.Color.White;
            this.cmMinIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmMinIso.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmMinIso.Items.AddRange(new object[] {
            " 1 min",
            " 2 min",
            " 3 min ",
            " 4 min",
            " 5 min",
            "10 min",
            "15 min"});
            this.cmMinIso.Location = new System.Drawing.Point(4, 32);
            this.cmMinIso.Name = "cmMinIso";
            this.cmMinIso.Size = new System.Drawing.Size(56, 22);
            this.cmMinIso.TabIndex = 3;
            this.toolTipPB.SetToolTip(this.cmMinIso, "Total Minutes");
            // 
            // btnPlay
            // 
            this.btnPlay.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnPlay.BackColor = System.Drawing.SystemColors.Control;
            this.btnPlay.Enabled = false;
            this.btnPlay.Image = ((System.Drawing.Image)(resources.GetObject("btnPlay.Image")));
            this.btnPlay.Location = new System.Drawing.Point(4, 17);
            this.btnPlay.Name = "btnPlay";
            this.btnPlay.Size = new System.Drawing.Size(20, 20);
            this.btnPlay.TabIndex = 4;
            this.toolTipPB.SetToolTip(this.btnPlay, "Play");
            this.btnPlay.UseVisualStyleBackColor = false;
            this.btnPlay.Click += new System.EventHandler(this.btnPlay_Click);
            // 
            // btnPause
            // 
            this.btnPause.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnPause.BackColor = System.Drawing.SystemColors.Control;
            this.btnPause.Enabled = false;
            this.btnPause.Image = ((System.Drawing.Image)(resources.GetObject("btnPause.Image")));
            this.btnPause.Location = new System.Drawing.Point(20, 17);
            this.btnPause.Name = "btnPause";
            this.btnPause.Size = new System.Drawing.Size(24, 20);
            this.btnPause.TabIndex = 5;
            this.toolTipPB.SetToolTip(this.btnPause, "Pause");
            this.btnPause.UseVisualStyleBackColor = false;
            this.btnPause.Click += new System.EventHandler(this.btnPause_Click);
            // 
            // btnForward
            // 
            this.btnForward.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnForward.BackColor = System.Drawing.SystemColors.Control;
            this.btnForward.Enabled = false;
            this.btnForward.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnForward.Image = ((System.Drawing.Image)(resources.GetObject("btnForward.Image")));
            this.btnForward.Location = new System.Drawing.Point(84, 17);
            this.btnForward.Name = "btnForward";
            this.btnForward.Size = new System.Drawing.Size(20, 20);
            this.btnForward.TabIndex = 16;
            this.toolTipPB.SetToolTip(this.btnForward, "Forward");
            this.btnForward.UseVisualStyleBackColor = false;
            this.btnForward.Click += new System.EventHandler(this.btnForward_Click);
            // 
            // btnReverse
            // 
            this.btnReverse.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnReverse.BackColor = System.Drawing.SystemColors.Control;
            this.btnReverse.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnReverse.Image = ((System.Drawing.Image)(resources.GetObject("btnReverse.Image")));
            this.btnReverse.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnReverse.Location = new System.Drawing.Point(64, 17);
            this.btnReverse.Name = "btnReverse";
            this.btnReverse.Size = new System.Drawing.Size(20, 20);
            this.btnReverse.TabIndex = 15;
            this.toolTipPB.SetToolTip(this.btnReverse, "Reverse");
            this.btnReverse.UseVisualStyleBackColor = false;
            this.btnReverse.Click += new System.EventHandler(this.btnReverse_Click);
            // 
            // btnStop
            // 
            this.btnStop.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnStop.BackColor = System.Drawing.SystemColors.Control;
            this.btnStop.Enabled = false;
            this.btnStop.Image = ((System.Drawing.Image)(resources.GetObject("btnStop.Image")));
            this.btnStop.Location = new System.Drawing.Point(44, 17);
            this.btnStop.Name = "btnStop";
            this.btnStop.Size = new System.Drawing.Size(20, 20);
            this.btnStop.TabIndex = 6;
            this.toolTipPB.SetToolTip(this.btnStop, "Stop");
            this.btnStop.UseVisualStyleBackColor = false;
            this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
            // 
            // btnViewSnapShots
            // 
            this.btnViewSnapShots.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnViewSnapShots.BackColor = System.Drawing.SystemColors.Control;
            this.btnViewSnapShots.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnViewSnapShots.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnViewSnapShots.Image = ((System.Drawing.Image)(resources.GetObject("btnViewSnapShots.Image")));
            this.btnViewSnapShots.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnViewSnapShots.Location = new System.Drawing.Point(104, 17);
            this.btnViewSnapShots.Name = "btnViewSnapShots";
            this.btnViewSnapShots.Size = new System.Drawing.Size(20, 20);
            this.btnViewSnapShots.TabIndex = 2;
            this.toolTipPB.SetToolTip(this.btnViewSnapShots, "View Snapshots");
            this.btnViewSnapShots.UseVisualStyleBackColor = false;
            this.btnViewSnapShots.Click += new System.EventHandler(this.btnViewSnapShots_Click);
            // 
            // btnISO
            // 
            this.btnISO.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnISO.BackColor = System.Drawing.SystemColors.Control;
            this.btnISO.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnISO.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnISO.Image = ((System.Drawing.Image)(resources.GetObject("btnISO.Image")));
            this.btnISO.Location = new System.Drawing.Point(124, 17);
            this.btnISO.Name = "btnISO";
            this.btnISO.Size = new System.Drawing.Size(20, 20);
            this.btnISO.TabIndex = 18;
            this.btnISO.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.toolTipPB.SetToolTip(this.btnISO, "Show ISO Control");
            this.btnISO.UseVisualStyleBackColor = false;
            this.btnISO.Click += new System.EventHandler(this.btnISO_Click);
            // 
            // cmbSpeed
            // 
            this.cmbSpeed.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSpeed.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSpeed.Items.AddRange(new object[] {
            ".5 X",
            "1 X",
            "2 X",
            "3 X",
            "4 X"});
            this.cmbSpeed.Location = new System.Drawing.Point(173, 16);
            this.cmbSpeed.Name = "cmbSpeed";
            this.cmbSpeed.Size = new System.Drawing.Size(48, 22);
            this.cmbSpeed.TabIndex = 17;
            this.toolTipPB.SetToolTip(this.cmbSpeed, "Speed");
            this.cmbSpeed.SelectedIndexChanged += new System.EventHandler(this.cmbSpeed_SelectedIndexChanged);
            // 
            // btnSearch
            // 
            this.btnSearch.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnSearch.BackColor = System.Drawing.SystemColors.Control;
            this.btnSearch.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSearch.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnSearch.Image = ((System.Drawing.Image)(resources.GetObject("btnSearch.Image")));
            this.btnSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSearch.Location = new System.Drawing.Point(227, 17);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(20, 20);
            this.btnSearch.TabIndex = 3;
            this.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.toolTipPB.SetToolTip(this.btnSearch, "Search");
            this.btnSearch.UseVisualStyleBackColor = false;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // cmbMin
            // 
            this.cmbMin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbMin.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbMin.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23",
            "24",
            "25",
            "26",
            "27",
            "28",
            "29",
            "30",
            "31",
            "32",
            "33",
            "34",
            "35",
            "36",
            "37",
            "38",
            "39",
            "40",
            "41",
            "42",
            "43",
            "44",
            "45",
            "46",
            "47",
            "48",
            "49",
            "50",
            "51",
            "52",
            "53",
            "54",
            "55",
            "56",
            "57",
            "58",
            "59"});
            this.cmbMin.Location = new System.Drawing.Point(136, 16);
            this.cmbMin.Name = "cmbMin";
            this.cmbMin.Size = new System.Drawing.Size(40, 22);
            this.cmbMin.TabIndex = 2;
            this.toolTipPB.SetToolTip(this.cmbMin, "Start Minutes");
            // 
            // cmbHour
            // 
            this.cmbHour.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbHour.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbHour.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23"});
            this.cmbHour.Location = new System.Drawing.Point(88, 16);
            this.cmbHour.Name = "cmbHour";
            this.cmbHour.Size = new System.Drawing.Size(40, 22);
            this.cmbHour.TabIndex = 1;
            this.toolTipPB.SetToolTip(this.cmbHour, "Start Hour");
            // 
            // cmbSec
            // 
            this.cmbSec.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cmbSec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSec.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSec.Items.AddRange(new object[] {
            "00",
            "01",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23",
            "24",
            "25",
            "26",
            "27",
            "28",
            "29",
            "30",
            "31",
            "32",
            "33",
            "34",
            "35",
            "36",
            "37",
            "38",
            "39",
            "40",
            "41",
            "42",
            "43",
            "44",
            "45",
            "46",
            "47",
            "48",
            "49",
            "50",
            "51",
            "52",
            "53",
            "54",
            "55",
            "56",
            "57",
            "58",
            "59"});
            this.cmbSec.Location = new System.Drawing.Point(184, 16);
            this.cmbSec.Name = "cmbSec";
            this.cmbSec.Size = new System.Drawing.Size(40, 22);
            this.cmbSec.TabIndex = 20;
            this.toolTipPB.SetToolTip(this.cmbSec, "Start Seconds");
            // 
            // btnNextFrame_SingleCam
            // 
            this.btnNextFrame_SingleCam.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.btnNextFrame_SingleCam.BackColor = System.Drawing.SystemColors.Control;
            this.btnNextFrame_SingleCam.Enabled = false;
            this.btnNextFrame_SingleCam.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnNextFrame_SingleCam.Image = ((System.Drawing.Image)(resources.GetObject("btnNextFrame_SingleCam.Image")));
            this.btnNextFrame_SingleCam.Location = new System.Drawing.Point(140, 17);
            this.btnNextFrame_SingleCam.Name = "btnNextFrame_SingleCam";
            this.btnNextFrame_SingleCam.Size = new System.Drawing.Size(32, 20);
            this.btnNextFrame_SingleCam.TabIndex = 22;
            this.toolTipPB.SetToolTip(this.btnNextFrame_SingleCam, "Move To Next Frame");
            this.btnNextFrame_SingleCam.UseVisualStyleBackColor = false;
            this.btnNextFrame_SingleCam.Click += new System.EventHandler(this.button1_Click);
            // 
            // panelSyncFill
            // 
            this.panelSyncFill.BackColor = System.Drawing.Color.Transparent;
            this.panelSyncFill.Controls.Add(this.lbSyncCameras);
            this.panelSyncFill.Controls.Add(this.btnSyncViewSnapShots);
            this.panelSyncFill.Controls.Add(this.grpBoxSyncExportISO);
            this.panelSyncFill.Controls.Add(this.lblSyncCamera);
            this.panelSyncFill.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelSyncFill.Location = new System.Drawing.Point(0, 48);
            this.panelSyncFill.Name = "panelSyncFill";
            this.panelSyncFill.Size = new System.Drawing.Size(792, 81);
            this.panelSyncFill.TabIndex = 1;
            // 
            // lbSyncCameras
            // 
            this.lbSyncCameras.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lbSyncCameras.BackColor = System.Drawing.Color.AliceBlue;
            this.lbSyncCameras.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbSyncCameras.ItemHeight = 14;
            this.lbSyncCameras.Items.AddRange(new object[] {
            NOCAMERA,
            NOCAMERA,
            NOCAMERA,
            NOCAMERA});
            this.lbSyncCameras.Location = new System.Drawing.Point(124, 16);
            this.lbSyncCameras.Name = "lbSyncCameras";
            this.lbSyncCameras.Size = new System.Drawing.Size(112, 60);
            this.lbSyncCameras.TabIndex = 25;
            this.lbSyncCameras.SelectedIndexChanged += new System.EventHandler(this.lbSyncCameras_SelectedIndexChanged);
            // 
            // panelSyncBottom
            // 
            this.panelSyncBottom.BackColor = System.Drawing.Color.Transparent;
            this.panelSyncBottom.Controls.Add(this.panelSyncFill);
            this.panelSyncBottom.Controls.Add(this.panelSyncTop);
            this.panelSyncBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelSyncBottom.Location = new System.Drawing.Point(0, 231);
            this.panelSyncBottom.Name = "panelSyncBottom";
            this.panelSyncBottom.Size = new System.Drawing.Size(792, 129);
            this.panelSyncBottom.TabIndex = 2;
            // 
            // panelMulti
            // 
            this.panelMulti.BackColor = System.Drawing.Color.Transparent;
            this.panelMulti.Controls.Add(this.panelMultiFill);
            this.panelMulti.Controls.Add(this.panelMultiTop);
            this.panelMulti.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelMulti.Location = new System.Drawing.Point(0, 191);
            this.panelMulti.Name = "panelMulti";
            this.panelMulti.Size = new System.Drawing.Size(792, 40);
            this.panelMulti.TabIndex = 3;
            this.panelMulti.Visible = false;
            // 
            // panelMultiFill
            // 
            this.panelMultiFill.BackColor = System.Drawing.Color.Transparent;
            this.panelMultiFill.Controls.Add(this.lnklblApply);
            this.panelMultiFill.Controls.Add(this.btnHide);
            this.panelMultiFill.Controls.Add(this.lbCameras);
            this.panelMultiFill.Controls.Add(this.lblCamera);
            this.panelMultiFill.Controls.Add(this.grpBoxExportISO);
            this.panelMultiFill.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelMultiFill.Location = new System.Drawing.Point(480, 0);
            this.panelMultiFill.Name = "panelMultiFill";
            this.panelMultiFill.Size = new System.Drawing.Size(312, 40);
            this.panelMultiFill.TabIndex = 1;
            // 
            // lnklblApply
            // 
            this.lnklblApply.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lnklblApply.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lnklblApply.LinkColor = System.Drawing.Color.Black;
            this.lnklblApply.Location = new System.Drawing.Point(68, 0);
            this.lnklblApply.Name = "lnklblApply";
            this.lnklblApply.Size = new System.Drawing.Size(84, 16);
            this.lnklblApply.TabIndex = 29;
            this.lnklblApply.TabStop = true;
            this.lnklblApply.Text = "Apply All";
            this.lnklblApply.Visible = false;
            this.lnklblApply.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnklblApply_LinkClicked);
            // 
            // lbCameras
            // 
            this.lbCameras.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lbCameras.BackColor = System.Drawing.Color.White;
            this.lbCameras.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbCameras.ItemHeight = 14;
            this.lbCameras.Items.AddRange(new object[] {
            NOCAMERA,
            NOCAMERA,
            NOCAMERA,
            NOCAMERA});
            this.lbCameras.Location = new System.Drawing.Point(12, 16);
            this.lbCameras.Name = "lbCameras";
            this.lbCameras.Size = new System.Drawing.Size(112, 60);
            this.lbCameras.TabIndex = 27;
            this.lbCameras.Visible = false;
            this.lbCameras.SelectedIndexChanged += new System.EventHandler(this.lbCameras_SelectedIndexChanged);
            // 
            // lblCamera
            // 
            this.lblCamera.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblCamera.BackColor = System.Drawing.Color.Transparent;
            this.lblCamera.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCamera.ForeColor = System.Drawing.Color.Black;
            this.lblCamera.Location = new System.Drawing.Point(16, 0);
            this.lblCamera.Name = "lblCamera";
            this.lblCamera.Size = new System.Drawing.Size(56, 16);
            this.lblCamera.TabIndex = 26;
            this.lblCamera.Text = "Cameras:";
            this.lblCamera.Visible = false;
            // 
            // grpBoxExportISO
            // 
            this.grpBoxExportISO.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.grpBoxExportISO.Controls.Add(this.btnGo);
            this.grpBoxExportISO.Controls.Add(this.label1);
            this.grpBoxExportISO.Controls.Add(this.cmbMinIso);
            this.grpBoxExportISO.Controls.Add(this.cmbHourIso);
            this.grpBoxExportISO.Controls.Add(this.lblStartAt);
            this.grpBoxExportISO.Controls.Add(this.cmMinIso);
            this.grpBoxExportISO.Controls.Add(this.label2);
            this.grpBoxExportISO.Location = new System.Drawing.Point(136, 0);
            this.grpBoxExportISO.Name = "grpBoxExportISO";
            this.grpBoxExportISO.Size = new System.Drawing.Size(320, 56);
            this.grpBoxExportISO.TabIndex = 24;
            this.grpBoxExportISO.TabStop = false;
            // 
            // label1
            // 
            this.label1.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.label1.BackColor = System.Drawing.Color.Transparent;
            this.label1.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = System.Drawing.Color.White;
            this.label1.Location = new System.Drawing.Point(220, 32);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(8, 16);
            this.label1.TabIndex = 22;
            this.label1.Text = ":";
            // 
            // lblStartAt
            // 
            this.lblStartAt.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblStartAt.BackColor = System.Drawing.Color.Transparent;
            this.lblStartAt.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblStartAt.ForeColor = System.Drawing.Color.Black;
            this.lblStartAt.Location = new System.Drawing.Point(60, 35);
            this.lblStartAt.Name = "lblStartAt";
            this.lblStartAt.Size = new System.Drawing.Size(120, 16);
            this.lblStartAt.TabIndex = 19;
            this.lblStartAt.Text = "Starting at:";
            // 
            // label2
            // 
            this.label2.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.label2.BackColor = System.Drawing.Color.Transparent;
            this.label2.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.ForeColor = System.Drawing.Color.Black;
            this.label2.Location = new System.Drawing.Point(72, 8);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(160, 16);
            this.label2.TabIndex = 9;
            this.label2.Text = "Export to ISO Image";
            // 
            // panelMultiTop
            // 
            this.panelMultiTop.BackColor = System.Drawing.Color.Transparent;
            this.panelMultiTop.Controls.Add(this.panelMultiSearch);
            this.panelMultiTop.Controls.Add(this.panelPlayControls);
            this.panelMultiTop.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelMultiTop.Location = new System.Drawing.Point(0, 0);
            this.panelMultiTop.Name = "panelMultiTop";
            this.panelMultiTop.Size = new System.Drawing.Size(480, 40);
            this.panelMultiTop.TabIndex = 0;
            // 
            // panelMultiSearch
            // 
            this.panelMultiSearch.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.panelMultiSearch.Controls.Add(this.label5);
            this.panelMultiSearch.Controls.Add(this.cmbSec);
            this.panelMultiSearch.Controls.Add(this.btnSearch);
            this.panelMultiSearch.Controls.Add(this.cmbMin);
            this.panelMultiSearch.Controls.Add(this.lblFrom);
            this.panelMultiSearch.Controls.Add(this.lblDay);
            this.panelMultiSearch.Controls.Add(this.dtTimePickStartDate);
            this.panelMultiSearch.Controls.Add(this.cmbHour);
            this.panelMultiSearch.Controls.Add(this.label3);
            this.panelMultiSearch.Location = new System.Drawing.Point(0, 0);
            this.panelMultiSearch.Name = "panelMultiSearch";
            this.panelMultiSearch.Size = new System.Drawing.Size(256, 40);
            this.panelMultiSearch.TabIndex = 4;
            // 
            // label5
            // 
            this.label5.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.label5.BackColor = System.Drawing.Color.Transparent;
            this.label5.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.ForeColor = System.Drawing.Color.Black;
            this.label5.Location = new System.Drawing.Point(176, 18);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(8, 16);
            this.label5.TabIndex = 21;
            this.label5.Text = ":";
            // 
            // lblFrom
            // 
            this.lblFrom.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblFrom.BackColor = System.Drawing.Color.Transparent;
            this.lblFrom.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFrom.ForeColor = System.Drawing.Color.Black;
            this.lblFrom.Location = new System.Drawing.Point(88, 0);
            this.lblFrom.Name = "lblFrom";
            this.lblFrom.Size = new System.Drawing.Size(64, 16);
            this.lblFrom.TabIndex = 12;
            this.lblFrom.Text = "Start Time:";
            // 
            // lblDay
            // 
            this.lblDay.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblDay.BackColor = System.Drawing.Color.Transparent;
            this.lblDay.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblDay.ForeColor = System.Drawing.Color.Black;
            this.lblDay.Location = new System.Drawing.Point(8, 0);
            this.lblDay.Name = "lblDay";
            this.lblDay.Size = new System.Drawing.Size(32, 16);
            this.lblDay.TabIndex = 11;
            this.lblDay.Text = "Day:";
            // 
            // dtTimePickStartDate
            // 
            this.dtTimePickStartDate.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.dtTimePickStartDate.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.dtTimePickStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtTimePickStartDate.Location = new System.Drawing.Point(0, 16);
            this.dtTimePickStartDate.Name = "dtTimePickStartDate";
            this.dtTimePickStartDate.Size = new System.Drawing.Size(78, 20);
            this.dtTimePickStartDate.TabIndex = 0;
            this.dtTimePickStartDate.ValueChanged += new System.EventHandler(this.dtTimePickStartDate_ValueChanged);
            // 
            // label3
            // 
            this.label3.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.label3.BackColor = System.Drawing.Color.Transparent;
            this.label3.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.ForeColor = System.Drawing.Color.Black;
            this.label3.Location = new System.Drawing.Point(128, 18);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(8, 16);
            this.label3.TabIndex = 14;
            this.label3.Text = ":";
            // 
            // panelPlayControls
            // 
            this.panelPlayControls.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.panelPlayControls.BackColor = System.Drawing.Color.Transparent;
            this.panelPlayControls.Controls.Add(this.btnPlay);
            this.panelPlayControls.Controls.Add(this.btnPause);
            this.panelPlayControls.Controls.Add(this.btnForward);
            this.panelPlayControls.Controls.Add(this.btnReverse);
            this.panelPlayControls.Controls.Add(this.lblSpeed);
            this.panelPlayControls.Controls.Add(this.btnStop);
            this.panelPlayControls.Controls.Add(this.btnViewSnapShots);
            this.panelPlayControls.Controls.Add(this.btnISO);
            this.panelPlayControls.Controls.Add(this.cmbSpeed);
            this.panelPlayControls.Controls.Add(this.btnNextFrame_SingleCam);
            this.panelPlayControls.Location = new System.Drawing.Point(256, 0);
            this.panelPlayControls.Name = "panelPlayControls";
            this.panelPlayControls.Size = new System.Drawing.Size(224, 40);
            this.panelPlayControls.TabIndex = 4;
            // 
            // lblSpeed
            // 
            this.lblSpeed.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.lblSpeed.BackColor = System.Drawing.Color.Transparent;
            this.lblSpeed.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSpeed.ForeColor = System.Drawing.Color.Black;
            this.lblSpeed.Location = new System.Drawing.Point(176, 0);
            this.lblSpeed.Name = "lblSpeed";
            this.lblSpeed.Size = new System.Drawing.Size(40, 16);
            this.lblSpeed.TabIndex = 1;
            this.lblSpeed.Text = "Speed: ";
            // 
            // imgListIcons
            // 
            this.imgListIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListIcons.ImageStream")));
            this.imgListIcons.TransparentColor = System.Drawing.Color.Transparent;
            this.imgListIcons.Images.SetKeyName(0, "");
            this.imgListIcons.Images.SetKeyName(1, "");
            this.imgListIcons.Images.SetKeyName(2, "");
            this.imgListIcons.Images.SetKeyName(3, "");
            this.imgListIcons.Images.SetKeyName(4, "");
            this.imgListIcons.Images.SetKeyName(5, "");
            this.imgListIcons.Images.SetKeyName(6, "");
            this.imgListIcons.Images.SetKeyName(7, "");
            this.imgListIcons.Images.SetKeyName(8, "");
            this.imgListIcons.Images.SetKeyName(9, "");
            this.imgListIcons.Images.SetKeyName(10, "");
            this.imgListIcons.Images.SetKeyName(11, "");
            // 
            // SyncPlayback
            // 
            this.BackColor = System.Drawing.Color.Gray;
            this.Controls.Add(this.panelMulti);
            this.Controls.Add(this.panelSyncBottom);
            this.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Name = "SyncPlayback";
            this.Size = new System.Drawing.Size(792, 360);
            this.BackColorChanged += new System.EventHandler(this.SyncPlayback_BackColorChanged);
            this.BackgroundImageChanged += new System.EventHandler(this.SyncPlayback_BackgroundImageChanged);
            this.Resize += new System.EventHandler(this.SyncPlayback_Resize);
            this.panelSyncTop.ResumeLayout(false);
            this.grpBoxSyncExportISO.ResumeLayout(false);
            this.panelSyncFill.ResumeLayout(false);
            this.panelSyncBottom.ResumeLayout(false);
            this.panelMulti.ResumeLayout(false);
            this.panelMultiFill.ResumeLayout(false);
            this.grpBoxExportISO.ResumeLayout(false);
            this.panelMultiTop.ResumeLayout(false);
            this.panelMultiSearch.ResumeLayout(false);
            this.panelPlayControls.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
        #region CreateLayout
        /// <summary>
        /// Rebuilds the views for a count of 0, 1, 2, 4, 9 or 16 and resets the slot lists. Sync
        /// mode lays out only 0, 1, 2 and 4. For 9 or 16 it returns after the bar switch made by
        /// IsSyncPlayback, with views and lists left as they were and the count set to the views
        /// held.
        /// </summary>
        public void createLayout(short piTotalCameras, bool pbSyncPlayback)
        {
            try
            {
                // The bars and DRAW_HEIGHT are switched first, because the grid methods below size
                // views from DRAW_HEIGHT.
                IsSyncPlayback = pbSyncPlayback;
                // The per-camera bar's list gets one NOCAMERA entry a slot, as the sync list below
                // (before case 1 selects its entry).
                if (IsSyncPlayback.Equals(false))
                {
                    lbCameras.Items.Clear();
                    for (int i = 0; i < piTotalCameras; i++) lbCameras.Items.Add(NOCAMERA);
                }
                switch (piTotalCameras)
                {
                    // Zero views: in per-camera mode the bar collapses to nothing, so the whole
                    // height is free.
                    case 0:
                        if (IsSyncPlayback.Equals(false))
                        {
                            panelMulti.Height = 0;
                            DRAW_HEIGHT = this.Height - panelMulti.Height;
                        }
                        enumTotalCamera = NoOfCam.Zero;
                        camViewArray.RemoveAll();
                        break;

                    // Single per-camera view: the bar shows the play controls with an ISO button,
                    // hides the camera list and Apply link, and turns apply-all off because there
                    // is only one slot.
                    case 1:
                        if (IsSyncPlayback.Equals(false))
                        {
                            panelMulti.Height = TOPHEIGHT;
                            DRAW_HEIGHT = this.Height - panelMulti.Height;
                            createOnecamView();

                            lblCamera.Visible = false;
                            lbCameras.Visible = false;
                            lnklblApply.Visible = false;
                            btnISO.Visible = true;
                            btnHide.Visible = true;

                            panelMultiTop.Dock = DockStyle.Top;
                            grpBoxExportISO.Dock = DockStyle.Fill;
                            APPLY_ALL = false;

                            if (InstPlayback.Equals(true))
                            {
                                panelPlayControls.Dock = DockStyle.Fill;
                                panelMultiSearch.Visible = false;
                            }
                            else
                            {
                                // Without instant playback both panels are undocked and keep their
                                // designer positions, so the search panel stays visible.
                                panelPlayControls.Dock = DockStyle.None;
                                panelMultiSearch.Dock = DockStyle.None;
                            }
                            // Highlights the only view and selects its list entry, which also runs
                            // lbCameras_SelectedIndexChanged.
                            camViewArray[0].showPlayerSelection(true);
                            lbCameras.SelectedIndex = 0;
                        }
                        else
                        {
                            createOnecamView();
                        }
                        break;

                    // Two and four views are built the same way in either mode.
                    case 2:
                        createTwocamView();
                        break;

                    case 4:
                        createFourcamView();
                        break;

                    case 9:
                        if (IsSyncPlayback.Equals(false))
                        {
                            createNinecamView();
                        }
                        else { enumTotalCamera = (NoOfCam)camViewArray.Count; return; }
                        break;

                    case 16:
                        if (IsSyncPlayback.Equals(false))
                        {
                            createSixteencamView();
                        }
                        else { enumTotalCamera = (NoOfCam)camViewArray.Count; return; }
                        break;
                }
                // After a rebuild each slot gets a Search command at normal speed. Sync mode keeps
                // four request flags whatever the view count; per-camera mode sizes the flags and
                // enumPlayMode to the view count and applies the theme to each new view.
                if (IsSyncPlayback.Equals(true))
                {
                    for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
                    {
                        camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Search, CommonLib.PlaybackSpeed.SpeedNormal);
                    }
                    requestVideoArray = new bool[4];
                }
                else
                {
                    // More than one view: show the camera list and Apply link, hide the ISO and
                    // Hide buttons, dock the search panel left and place the ISO group 140 pixels
                    // right of the list.
                    if (piTotalCameras > 1)
                    {
                        lblCamera.Visible = true;
                        lbCameras.Visible = true;
                        lnklblApply.Visible = true;
                        btnISO.Visible = false;
                        btnHide.Visible = false;
                        panelMultiTop.Dock = DockStyle.Left;
                        grpBoxExportISO.Dock = DockStyle.None;
                        grpBoxExportISO.Left = lbCameras.Left + 140;
                        grpBoxExportISO.Anchor = AnchorStyles.Top;
                        panelMultiSearch.Visible = true;

                        panelPlayControls.Dock = DockStyle.Fill;
                        panelMultiSearch.Dock = DockStyle.Left;
                    }

                    for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
                    {
                        camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Search, CommonLib.PlaybackSpeed.SpeedNormal);
                        camViewArray[i].THEME = (short)THEME;
                    }
                    // Both arrays are replaced, so earlier per-slot modes and request flags are
                    // dropped; TotalRequestedVideo is left as it was.
                    enumPlayMode = new Mode[(short)enumTotalCamera];
                    requestVideoArray = new bool[(short)enumTotalCamera];
                }
                // The sync list always gets one NOCAMERA entry per requested view, in either mode;
                // init later replaces an entry with a camera name.
                lbSyncCameras.Items.Clear();
                for (int i = 0; i < piTotalCameras; i++)
                {
                    lbSyncCameras.Items.Add(NOCAMERA);
                }
            }
            catch (Exception e)
            {
                // Any failure is shown in a message box naming the exception's source.
                System.Windows.Forms.MessageBox.Show(e.Message + " in " + e.Source);
            }
        }

        /// <summary>
        /// The create*View methods share one sequence: zero the count, empty the array, set the new
        /// count, add views with bCreate true, then show them. showOpenCamCtrl loops up to the new
        /// count, so it has to run after the views exist.
        /// </summary>
        private void createOnecamView()
        {
            enumTotalCamera = NoOfCam.Zero;
            camViewArray.RemoveAll();
            enumTotalCamera = NoOfCam.One;
            bCreate = true;
            oneCamera();
            showOpenCamCtrl(true);
        }
        private void createTwocamView()
        {
            enumTotalCamera = NoOfCam.Zero;
            camViewArray.RemoveAll();
            enumTotalCamera = NoOfCam.Two;
            bCreate = true;
            twoCamera();
            showOpenCamCtrl(true);
        }
        private void createFourcamView()
        {
            enumTotalCamera = NoOfCam.Zero;
            camViewArray.RemoveAll();
            enumTotalCamera = NoOfCam.Four;
            bCreate = true;
            fourCamera();
            showOpenCamCtrl(true);
        }
        private void createNinecamView()
        {
            enumTotalCamera = NoOfCam.Zero;
            camViewArray.RemoveAll();
            enumTotalCamera = NoOfCam.Nine;
            bCreate = true;
            nineCamera();
            showOpenCamCtrl(true);
        }
        private void createSixteencamView()
        {
            enumTotalCamera = NoOfCam.Zero;
            camViewArray.RemoveAll();
            enumTotalCamera = NoOfCam.Sixteen;
            bCreate = true;
            sixteenCamera();
            showOpenCamCtrl(true);
        }

        /// <summary>
        /// One view centred in the drawing area. Example with the default 792 by 231 area: findSize
        /// returns 300 by 225, so the view goes at left (792 - 300) / 2 + 3 = 249 and top (231 -
        /// 225) / 2 + 3 = 6.
        /// </summary>
        private void oneCamera()
        {
            int[] retArr = findSize(DRAW_WIDTH, DRAW_HEIGHT);
            sizeAndPositionControl(FIRSTCAM, (int)retArr[0], (int)retArr[1],
            (DRAW_WIDTH - (int)retArr[0]) / 2 + CLEARANCE, (DRAW_HEIGHT - (int)retArr[1]) / 2 + CLEARANCE);
            bCreate = false;
        }

        /// <summary>
        /// Two views side by side: each cell is sized from half the width, the pair is centred, and
        /// the second view sits one view width plus INTERCLEARANCE right of the first. The second
        /// position is read back from camViewArray[0], so the first view must be placed first.
        /// </summary>
        private void twoCamera()
        {
            int[] retArr = findSize(DRAW_WIDTH / 2, DRAW_HEIGHT);
            sizeAndPositionControl(FIRSTCAM, (int)retArr[0], (int)retArr[1],
            (DRAW_WIDTH - (int)retArr[0] * 2) / 2 + CLEARANCE, (DRAW_HEIGHT - (int)retArr[1]) / 2 + CLEARANCE);
            sizeAndPositionControl(SECCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[0].Left + retArr[0] + INTERCLEARANCE, camViewArray[0].Top);
            bCreate = false;
        }

        /// <summary>
        /// 2 by 2 grid: the second row sits one view height plus INTERCLEARANCE below view 0, and
        /// view 3 takes view 2's top. Every position after the first is read from views already
        /// placed, so the calls must stay in this order.
        /// </summary>
        private void fourCamera()
        {
            int[] retArr = findSize(DRAW_WIDTH / 2, DRAW_HEIGHT / 2);
            sizeAndPositionControl(FIRSTCAM, (int)retArr[0], (int)retArr[1],
            (DRAW_WIDTH - (int)retArr[0] * 2) / 2 + CLEARANCE, (DRAW_HEIGHT - (int)retArr[1] * 2) / 2 + CLEARANCE);
            sizeAndPositionControl(SECCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[0].Left + retArr[0] + INTERCLEARANCE, camViewArray[0].Top);
            sizeAndPositionControl(THIRDCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[0].Left, camViewArray[0].Top + retArr[1] + INTERCLEARANCE);
            sizeAndPositionControl(FOURTHCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[0].Left + retArr[0] + INTERCLEARANCE, camViewArray[THIRDCAM].Top);
            bCreate = false;
        }

        /// <summary>
        /// 3 by 3 grid. Columns come from the lefts of views 0 and 1 plus one width and the gap;
        /// rows come from the tops of views 0, 3 and 6. Two pixels are taken from the height before
        /// dividing by three.
        /// </summary>
        private void nineCamera()
        {
            int[] retArr = findSize(DRAW_WIDTH / 3, (DRAW_HEIGHT - 2) / 3);
            sizeAndPositionControl(FIRSTCAM, (int)retArr[0], (int)retArr[1],
            (DRAW_WIDTH - (int)retArr[0] * 3) / 2 + CLEARANCE, (DRAW_HEIGHT - (int)retArr[1] * 3) / 2 + CLEARANCE);
            sizeAndPositionControl(SECCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[0].Left + retArr[0] + INTERCLEARANCE, camViewArray[0].Top);
            sizeAndPositionControl(THIRDCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[1].Left + retArr[0] + INTERCLEARANCE, camViewArray[0].Top);
            sizeAndPositionControl(FOURTHCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[0].Left, camViewArray[0].Top + retArr[1] + INTERCLEARANCE);
            sizeAndPositionControl(FIFTHCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[0].Left + retArr[0] + INTERCLEARANCE, camViewArray[FOURTHCAM].Top);
            sizeAndPositionControl(SIXTHCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[1].Left + retArr[0] + INTERCLEARANCE, camViewArray[FOURTHCAM].Top);
            sizeAndPositionControl(SEVENTHCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[0].Left, camViewArray[FOURTHCAM].Top + retArr[1] + INTERCLEARANCE);
            sizeAndPositionControl(EIGHTHCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[0].Left + retArr[0] + INTERCLEARANCE, camViewArray[SEVENTHCAM].Top);
            sizeAndPositionControl(NINETHCAM, (int)retArr[0], (int)retArr[1],
            camViewArray[1].Left + retArr[0] + INTERCLEARANCE, camViewArray[SEVENTHCAM].Top);
            bCreate = false;
        }
        /// <summary>
        /// 4 by 4 grid. The first row is laid left to right from view 0; each later row starts one
        /// height plus the gap below the first view of the row above and takes its columns from the
        /// lefts of views 0 to 3. Four pixels are taken from the height before dividing by four.
        /// </summary>
        private void sixteenCamera()
        {
            int[] retArr = findSize(DRAW_WIDTH / 4, (DRAW_HEIGHT - 4) / 4);
            sizeAndPositionControl(FIRSTCAM, retArr[0], retArr[1],
            (DRAW_WIDTH - retArr[0] * 4) / 2 + CLEARANCE, (DRAW_HEIGHT - retArr[1] * 4) / 2 + CLEARANCE);
            sizeAndPositionControl(SECCAM, retArr[0], retArr[1],
            camViewArray[0].Left + retArr[0] + INTERCLEARANCE, camViewArray[0].Top);
            sizeAndPositionControl(THIRDCAM, retArr[0], retArr[1],
            camViewArray[1].Left + retArr[0] + INTERCLEARANCE, camViewArray[0].Top);
            sizeAndPositionControl(FOURTHCAM, retArr[0], retArr[1],
            camViewArray[2].Left + retArr[0] + INTERCLEARANCE, camViewArray[0].Top);
            sizeAndPositionControl(FIFTHCAM, retArr[0], retArr[1],
            camViewArray[0].Left, camViewArray[0].Top + retArr[1] + INTERCLEARANCE);
            sizeAndPositionControl(SIXTHCAM, retArr[0], retArr[1],
            camViewArray[1].Left, camViewArray[FIFTHCAM].Top);
            sizeAndPositionControl(SEVENTHCAM, retArr[0], retArr[1],
            camViewArray[2].Left, camViewArray[FIFTHCAM].Top);
            sizeAndPositionControl(EIGHTHCAM, retArr[0], retArr[1],
            camViewArray[3].Left, camViewArray[SIXTHCAM].Top);
            sizeAndPositionControl(NINETHCAM, retArr[0], retArr[1],
            camViewArray[0].Left, camViewArray[FIFTHCAM].Top + retArr[1] + INTERCLEARANCE);
            sizeAndPositionControl(TENTHCAM, retArr[0], retArr[1],
            camViewArray[1].Left, camViewArray[NINETHCAM].Top);
            sizeAndPositionControl(ELEVENTHCAM, retArr[0], retArr[1],
            camViewArray[2].Left, camViewArray[NINETHCAM].Top);
            sizeAndPositionControl(TWELVETHCAM, retArr[0], retArr[1],
            camViewArray[3].Left, camViewArray[NINETHCAM].Top);
            sizeAndPositionControl(THIRTEENTHCAM, retArr[0], retArr[1],
            camViewArray[0].Left, camViewArray[NINETHCAM].Top + retArr[1] + INTERCLEARANCE);
            sizeAndPositionControl(FOURTEENTHCAM, retArr[0], retArr[1],
            camViewArray[1].Left, camViewArray[THIRTEENTHCAM].Top);
            sizeAndPositionControl(FIFTEENTHCAM, retArr[0], retArr[1],
            camViewArray[2].Left, camViewArray[THIRTEENTHCAM].Top);
            sizeAndPositionControl(SIXTEENTHCAM, retArr[0], retArr[1],
            camViewArray[3].Left, camViewArray[THIRTEENTHCAM].Top);
            bCreate = false;
        }
        #endregion
        #region Set PROTOCOL
        /// <summary>
        /// Marks each existing slot encrypted or not through the per-slot overload, by whether the
        /// argument is exactly HTTPS.
        /// </summary>
        public void setPROTOCOL(string psPROTOCOL)
        {
            //If "https://" is set it means that it's encrypted else not
            strPROTOCOL = psPROTOCOL;
            strPROTOCOL = CommonLib.ProtocolPrefix;
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                setPROTOCOL(i, psPROTOCOL);
            }
        }
        public string getPROTOCOL()
        {
            return strPROTOCOL;
        }
        #endregion
        #region Set PROTOCOL for Slot No
        /// <summary>
        /// Slots at or past the view count are ignored. mbEncrypted follows the last slot set and
        /// is what init later passes to each view.
        /// </summary>
        private void setPROTOCOL(short pnSlotNo, string psPROTOCOL)
        {
            if (pnSlotNo < (short)enumTotalCamera)
            {
                if (psPROTOCOL.Equals(HTTPS))
                {
                    camViewArray[pnSlotNo].Encrypted = true;
                    mbEncrypted = true;
                }
                else
                {
                    camViewArray[pnSlotNo].Encrypted = false;
                    mbEncrypted = false;
                }
            }
        }
        #endregion
        #region Size and Position Control
        /// <summary>
        /// In create mode a new view is appended, so slots fill in call order and pnSlotNo is not
        /// read; otherwise the existing view at pnSlotNo is resized and moved.
        /// </summary>
        private void sizeAndPositionControl(short pnSlotNo, int piWidth, int piHeight, int piLeft, int piTop)
        {
            if (bCreate.Equals(true))
            {
                camViewArray.AddNewCamControl(piWidth, piHeight, piLeft, piTop);
            }
            else
            {
                camViewArray[pnSlotNo].Width = piWidth;
                camViewArray[pnSlotNo].Height = piHeight;
                camViewArray[pnSlotNo].Left = piLeft;
                camViewArray[pnSlotNo].Top = piTop;
            }
        }
        #endregion
        #region Find Dimensions of Control
        /// <summary>
        /// Largest 4:3 size that fits the cell once CLEARANCE is taken from each side; returns
        /// width, height and the leftover horizontal and vertical margins, of which callers here
        /// read only the first two. A wide cell starts from a third of its height and, while four
        /// of those units are wider than the cell, drops the height by 10 and retries; a tall cell
        /// uses a quarter of its width. Example: 206 by 186 leaves 200 by 180; units 60, 56 and 53
        /// overshoot, 50 fits, giving 200 by 150 with margins 0 and 15.
        /// </summary>
        private int[] findSize(int piWidth, int piHeight)
        {
            // 4 : 3 is the aspect ratio
            int[] retArr = new int[4] { 80, 60, CLEARANCE, CLEARANCE };
            int actWidth = piWidth;
            int actHeight = piHeight;
            int tempWidth = 0, tempHeight = 0;
            int width = actWidth - 2 * CLEARANCE;
            int height = actHeight - 2 * CLEARANCE;
            int actempHeight = height;

            if (width >= height)
            {
                tempHeight = (int)height / YASPECT;
                while (((tempHeight * XASPECT) > width))
                {
                    actempHeight -= 10;
                    tempHeight = (int)actempHeight / YASPECT;
                }
            }
            else
            {
                tempHeight = (int)width / XASPECT;
            }

            tempWidth = tempHeight * XASPECT;
            tempHeight = tempHeight * YASPECT;

            retArr[0] = (int)tempWidth;
            retArr[1] = (int)tempHeight;
            retArr[2] = (int)(width - tempWidth) / 2;
            retArr[3] = (int)(height - tempHeight) / 2;

            return retArr;
        }
        #endregion
        #region RemoveAll VideoControls
        /// <summary>
        /// Sets view visibility before zeroing the count, because showOpenCamCtrl loops up to the
        /// count; then empties the array. Failures are logged.
        /// </summary>
        public void RemoveAll(bool bVisible)
        {
            try
            {
                showOpenCamCtrl(bVisible);
                enumTotalCamera = NoOfCam.Zero;
                camViewArray.RemoveAll();
            }
            catch (Exception e)
            {
                logError("ViewControl-RemoveAll", e);
            }
        }
        #endregion
        #region DisposeAll VideoControls
        /// <summary>
        /// Same order as RemoveAll, then disposes the views and drops the array. camViewArray is
        /// created only in the constructor, so after this call any method that reaches a view
        /// throws.
        /// </summary>
        public void DisposeAll(bool bVisible)
        {
            showOpenCamCtrl(bVisible);
            enumTotalCamera = NoOfCam.Zero;
            camViewArray.DisposeAll();
            camViewArray = null;
        }
        #endregion
        #region Show OpenCamCtrl
        /// <summary>
        /// Shows or hides views 0 up to the stored count; does nothing when the array is null or
        /// empty.
        /// </summary>
        private void showOpenCamCtrl(bool bVisible)
        {
            if (camViewArray != null && camViewArray.Count > 0)
            {
                for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
                {
                    camViewArray[i].Visible = bVisible;
                }
            }
        }
        #endregion
        #region Function to Check For Exception
        /// <summary>
        /// Logs through CommonLib under this control's module name.
        /// </summary>
        internal static void logError(string pstrFunction, Exception ex)
        {
            CommonLib.logError(ModuleName, pstrFunction, ex);
        }
        public static void showError(string pstrError)
        {
            System.Windows.Forms.MessageBox.Show(pstrError, ModuleName,
                MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        #endregion
        #region Size and Positions of all Videocontrols in VideoWindow.
        /// <summary>
        /// Skips redrawing while the parent form is minimized and also on the first resize after it
        /// leaves that state, recording the new state each time. Example: minimizing records
        /// Minimized and returns; restoring records Normal and still returns; the next resize
        /// redraws. Without a parent form every resize redraws.
        /// </summary>
        private void SyncPlayback_Resize(object sender, System.EventArgs e)
        {
            if (this.ParentForm != null)
            {
                if (this.ParentForm.WindowState.Equals(System.Windows.Forms.FormWindowState.Minimized) ||
                    currParentWindowState.Equals(System.Windows.Forms.FormWindowState.Minimized))
                {
                    currParentWindowState = this.ParentForm.WindowState;
                    return;
                }
            }
            drawVideoControl();
        }

        /// <summary>
        /// Recomputes the drawing area from the visible bar and moves the existing views for the
        /// stored count; with bCreate false the grid methods only reposition. A count of zero
        /// changes nothing.
        /// </summary>
        public void drawVideoControl()
        {
            if (IsSyncPlayback.Equals(true))
            {
                DRAW_WIDTH = this.Width;
                DRAW_HEIGHT = this.Height - panelSyncBottom.Height;
            }
            else
            {
                DRAW_WIDTH = this.Width;
                DRAW_HEIGHT = this.Height - panelMulti.Height;
            }
            switch (enumTotalCamera)
            {
                case NoOfCam.One:
                    oneCamera();
                    break;

                case NoOfCam.Two:
                    twoCamera();
                    break;

                case NoOfCam.Four:
                    fourCamera();
                    break;

                case NoOfCam.Nine:
                    nineCamera();
                    break;

                case NoOfCam.Sixteen:
                    sixteenCamera();
                    break;
            }
        }
        #endregion

        #region Get Nvr IP for the slot no
        /// <summary>
        /// Returns an empty string for a slot at or past the view count or when reading fails.
        /// </summary>
        [Description("Get Nvr IP for the slot no")]
        public string getNvrIP(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    return camViewArray[psiSlotNo].NVR_IPADDR;
                }
            }
            catch
            {
                return "";
            }
            return "";
        }
        #endregion

        #region Set Nvr IP for the slot no
        [Description("Set Nvr IP for the slot no")]
        public void setNvrIP(short psiSlotNo, string pstrNvrIP)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].NVR_IPADDR = pstrNvrIP;
                }
            }
            catch (Exception ex)
            {
                logError("setNvrIP", ex);
            }
        }
        #endregion
        #region Set Nvr IP for all the slots
        /// <summary>
        /// The all-slot setters here call their per-slot versions, so each slot gets the same range
        /// check and error handling.
        /// </summary>
        [Description("Set Nvr IP for all the slots")]
        public void setNvrIP(string pstrNvrIP)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                setNvrIP(i, pstrNvrIP);
            }
        }
        #endregion
        #region Init the common VE Parameters for a Camera(playback only)
        /// <summary>
        /// Configures one slot's view for recorded playback and writes the camera name into that
        /// slot's list entry; searches start only slots whose entry is no longer NOCAMERA, so this
        /// call is what makes a slot playable. The view also gets mbEncrypted, a fixed 30, the
        /// optical PTZ type and all its buttons hidden. Each call forces Forward and overwrites the
        /// shared RecDest. A slot at or past the view count shows a warning instead.
        /// </summary>
        public void init(short psiSlotNo, string pstrNvrIP, int piCamIndex, string pstrCameraName, string pstrCameraBrand,string NvrName,
            string pstrUserName, string pstrPassword, bool pbSyncPlayback, bool pbUseIpp, bool pbMegaPixelCamera, int piFishEyeCam,
            CommonLib.VideoCodec Codec, string RecordingDest)
        {
            if (psiSlotNo < (short)enumTotalCamera)
            {
                camViewArray[psiSlotNo].init(mbEncrypted, pstrUserName, pstrPassword, pstrNvrIP, piCamIndex.ToString(),
                pstrCameraName,pstrCameraBrand,NvrName, "", 30, CommonLib.EPtzType.Optical, pbUseIpp, pbMegaPixelCamera, piFishEyeCam,Codec, CommonLib.PlayerMode.RecVideo);
                if (IsSyncPlayback.Equals(true))
                {
                    lbSyncCameras.Items[psiSlotNo] = pstrCameraName;
                }
                else
                {
                    // Per-camera mode turns off the view's own sync flag; in sync mode
                    // SyncPlaybackVideo sets it later.
                    camViewArray[psiSlotNo].SyncPlayback = false;
                    lbCameras.Items[psiSlotNo] = pstrCameraName;
                }
                camViewArray[psiSlotNo].showButtons(false, false, false, false, false, false, false, false,false);
                PlayDirection = Direction.Forward;
                RecDest = RecordingDest;
            }
            else
            {
                showError("Total Cameras less than " + (psiSlotNo + 1));
            }
        }
        #endregion

        #region Get camera name for the slot no
        [Description("Get camera name for the slot no")]
        public string getCameraName(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    return camViewArray[psiSlotNo].CAM_NAME;
                }
            }
            catch
            {
                return "";
            }
            return "";
        }
        #endregion

        #region Set Camera Name for the slot no
        [Description("Set Camera Name for the slot no")]
        public void setCameraName(short psiSlotNo, string pstrCameraName)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].CAM_NAME = pstrCameraName;
                }
            }
            catch (Exception ex)
            {
                logError("setCamName", ex);
            }
        }
        #endregion
        #region Set Camera Name for all the slots
        [Description("Set Camera Name for all the slots")]
        public void setCameraName(string pstrCameraName)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                setCameraName(i, pstrCameraName);
            }
        }
        #endregion

        #region Get the Camera Index from VideoExpress
        /// <summary>
        /// Returns -1 for a slot out of range or an index that does not parse as int.
        /// </summary>
        public int getCamIndex(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    return int.Parse(camViewArray[psiSlotNo].CAM_INDEX);
                }
            }
            catch
            {
                return -1;
            }
            return -1;
        }
        #endregion

        #region Set the VideoExpress Camera Index for the slot no
        [Description("Set Camera Index for the slot no")]
        public void setCamIndex(short psiSlotNo, int piCamIndex)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].CAM_INDEX = piCamIndex.ToString();
                }
            }
            catch (Exception ex)
            {
                logError("setCamIndex", ex);
            }
        }
        #endregion

        #region Set the VideoExpress Camera Index for all the slots
        [Description("Set Camera Index for all the slots")]
        public void setCamIndex(int piCamIndex)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                setCamIndex(i, piCamIndex);
            }
        }
        #endregion

        #region Set the user name for the slot no
        /// <summary>
        /// Unlike the other per-slot setters, failures here show a message box instead of being
        /// logged.
        /// </summary>
        [Description("Set User Name for the slot no")]
        public void setUserName(short psiSlotNo, string pstrUserName)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].USER_NAME = pstrUserName;
                }
            }
            catch (Exception ex)
            {
                showError("setUserName -" + ex.Message);
            }
        }
        #endregion

        #region Set the user name for all the slots
        [Description("Set User Name for all the slots")]
        public void setUserName(string pstrUserName)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                setUserName(i, pstrUserName);
            }
        }
        #endregion

        #region Set the password for the slot no
        [Description("Set Password for the slot no")]
        public void setPassword(short psiSlotNo, string pstrPassword)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].USER_PASSWD = pstrPassword;
                }
            }
            catch (Exception ex)
            {
                showError("setPassword -" + ex.Message);
            }
        }
        #endregion
        #region Set the password for all the slots
        [Description("Set Password for all the slots")]
        public void setPassword(string pstrPassword)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                setPassword(i, pstrPassword);
            }
        }
        #endregion

        #region Set SyncPlayback for a slot
        [Description("Set SyncPlayback for a slot")]
        public void setSyncPlayback(short psiSlotNo, bool pbSyncPlayback)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].SyncPlayback = pbSyncPlayback;
                }
            }
            catch (Exception ex)
            {
                logError("setSyncPlayback", ex);
            }
        }
        #endregion
        #region Set SyncPlayback for all the slots
        /// <summary>
        /// Loops directly, without the range check or error handling of the per-slot overload.
        /// </summary>
        [Description("Set SyncPlayback for all the slots")]
        public void setSyncPlayback(bool pbSyncPlayback)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                camViewArray[i].SyncPlayback = pbSyncPlayback;
            }
        }
        #endregion

        #region Start Playback for for all the slots
        /// <summary>
        /// Builds the start time from the current mode's date picker and combo indexes. Sync mode
        /// starts every named slot through SyncPlaybackVideo, which builds the same time again;
        /// per-camera mode plays a ten-minute window through PlaybackVideo.
        /// </summary>
        [Description("Start Playback for for all the slots")]
        public void startPlayback()
        {
            if (IsSyncPlayback)
            {
                PbStartTime = new DateTime(dtSyncStartDate.Value.Year, dtSyncStartDate.Value.Month, dtSyncStartDate.Value.Day, cmbSyncHour.SelectedIndex, cmbSyncMin.SelectedIndex, cmbSyncSec.SelectedIndex);
                SyncPlaybackVideo();
            }
            else
            {
                PbStartTime = new DateTime(dtTimePickStartDate.Value.Year, dtTimePickStartDate.Value.Month, dtTimePickStartDate.Value.Day, cmbHour.SelectedIndex, cmbMin.SelectedIndex, cmbSec.SelectedIndex);
                PlaybackVideo(PbStartTime, PbStartTime.AddMinutes(10));
            }
            resetNextFrameAllSlots();
        }
        #endregion

        #region Stop Playback for the slot no
        [Description("Stop Playback for the slot no")]
        public void stopPlaybackForSlot(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].stopVideo();
                }
            }
            catch (Exception ex)
            {
                logError("stopPlaybackForSlot", ex);
            }
        }
        #endregion
        #region Stop Playback for for all the slots
        /// <summary>
        /// Stops each view directly, leaving request flags, TotalRequestedVideo and play modes as
        /// they were.
        /// </summary>
        [Description("Stop Playback for for all the slots")]
        public void stopPlayback()
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                stopPlaybackForSlot(i);
            }
        }
        #endregion

        #region setVZTimeOffset for the slot no
        /// <summary>
        /// The offset is in ticks and is passed unchanged to the view's setNVRTimeOffset.
        /// </summary>
        [Description("setVZTimeOffset for the slot no")]
        public void setVZTimeOffsetForSlot(short psiSlotNo, long plOffsetInTicks)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].setNVRTimeOffset(plOffsetInTicks);
                }
            }
            catch (Exception ex)
            {
                logError("setVZTimeOffsetForSlot", ex);
            }
        }
        #endregion
        #region setVZTimeOffset for for all the slots
        [Description("setVZTimeOffset for for all the slots")]
        public void setVZTimeOffset(long plOffsetInTicks)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                setVZTimeOffsetForSlot(i, plOffsetInTicks);
            }
        }
        #endregion
        #region PlayButton Click Events
        private void btnSyncSearch_Click(object sender, System.EventArgs e)
        {
            if (IsSyncPlayback)
            {
                SyncPlaybackVideo();
                btnNextFrame_MultiCam.Enabled = true;
            }
        }
        /// <summary>
        /// Sync search: resets speed to "1 X" and direction to Forward, copies the start hour and
        /// minute into the ISO combos, then gives each named slot a ten-minute search from the
        /// chosen date and time, starts it and counts it as requested. Per-second events, which
        /// drive CamControlArray_FinDisplayingSec, are turned on only when every slot is MJPEG.
        /// </summary>
        private void SyncPlaybackVideo()
        {
            btnSyncPause.Enabled = true;
            btnSyncStop.Enabled = true;
            bAllMJPGCams = true;
            cmbSyncHourIso.SelectedIndex = cmbSyncHour.SelectedIndex;
            cmbSyncMinIso.SelectedIndex = cmbSyncMin.SelectedIndex;
            cmbSyncSpeed.SelectedIndex = NORMAL + 1;
            PlayDirection = Direction.Forward;
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                // A single non-MJPEG slot clears the flag for the whole search, including slots
                // that hold no camera name.
                if (!camViewArray[i].CurrVideoCodec.Equals(CommonLib.VideoCodec.MJPEG))
                {
                    bAllMJPGCams = false;
                }
            }
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {

                if (lbSyncCameras.Items[i].ToString() != NOCAMERA)
                {
                    PbStartTime = new DateTime(dtSyncStartDate.Value.Year, dtSyncStartDate.Value.Month, dtSyncStartDate.Value.Day, cmbSyncHour.SelectedIndex, cmbSyncMin.SelectedIndex, cmbSyncSec.SelectedIndex);
                    camViewArray[i].setSearchParams(PbStartTime, PbStartTime.AddMinutes(10), AppStartupPath);
                    if (bAllMJPGCams)
                    {
                        camViewArray[i].SyncPlayback = true;
                        camViewArray[i].setRaiseEventForEverySecond(true);
                    }
                    camViewArray[i].playVideo();
                    if (!requestVideoArray[i]) TotalRequestedVideo++;
                    requestVideoArray[i] = true;
                    // Inside the loop this only records Play, unless the mode was Pause, in which
                    // case the setter's resume branch also runs. The check after the loop reads
                    // the stored mode, so the warning shows only when no slot set Play and the
                    // mode was not already Play.
                    PlayMode = Mode.Play;
                }
            }
            if ((PlayMode.Equals(Mode.Play)).Equals(false))
            {
                System.Windows.Forms.MessageBox.Show("No Cameras Loaded", APPLNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        #endregion
        #region STOP Playback
        private void btnSyncStop_Click(object sender, System.EventArgs e)
        {
            if (IsSyncPlayback)
            {
                PlayMode = Mode.Stop;
                btnNextFrame_MultiCam.Enabled = false;
            }
        }
        #endregion
        #region Reverse Playback
        private void btnSyncReverse_Click(object sender, System.EventArgs e)
        {
            PlayDirection = Direction.Reverse;
        }
        #endregion
        #region Forward Playback
        private void btnSyncForward_Click(object sender, System.EventArgs e)
        {
            PlayDirection = Direction.Forward;
        }
        #endregion
        #region PAUSE Playback
        /// <summary>
        /// Sync mode pauses through PlayMode. Otherwise the per-camera rule applies: all slots when
        /// apply-all is on or only one view exists, else the slot selected in lbCameras.
        /// </summary>
        private void btnSyncPause_Click(object sender, System.EventArgs e)
        {
            if (IsSyncPlayback)
            {
                PlayMode = Mode.Pause;
                btnNextFrame_MultiCam.Enabled = true;
            }
            else
            {
                if (APPLY_ALL.Equals(true) || camViewArray.Count.Equals(1))
                {
                    for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
                    {
                        SetPlayMode(i, Mode.Pause);
                        btnNextFrame_SingleCam.Enabled = true;
                    }
                }
                else
                {
                    if (lbCameras.SelectedItems.Count > 0)
                    {
                        SetPlayMode(lbCameras.SelectedIndex, Mode.Pause);
                    }
                }
            }
        }
        #endregion
        private void dtSyncStartDate_ValueChanged(object sender, System.EventArgs e)
        {
            lblSyncStartAt.Text = "Starting at: " + dtSyncStartDate.Value.ToString();
        }

        #region Create ISO Image
        /// <summary>
        /// Requests an ISO for each selected list entry that holds a camera by passing a
        /// createVZIso URL to Process.Start. The date comes from the sync date picker, the length
        /// from objIsoMin at the length combo's index, and the start from the ISO hour and minute
        /// text, which SyncPlaybackVideo last copied from the search time. With no selection a
        /// warning is shown; errors are logged.
        /// </summary>
        private void btnSyncGo_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (lbSyncCameras.SelectedItems.Count > 0)
                {
                    foreach (int iLbIndex in lbSyncCameras.SelectedIndices)
                    {
                        if (lbSyncCameras.Items[iLbIndex].ToString() != NOCAMERA)
                        {
                            string url = CommonLib.ProtocolPrefix + camViewArray[iLbIndex].NVR_IPADDR + "/vz-cgi/createVZIso?camIndex="
                                + camViewArray[iLbIndex].CAM_INDEX + "&year=" + dtSyncStartDate.Value.Year + "&day=" + dtSyncStartDate.Value.Day
                                + "&month=" + dtSyncStartDate.Value.Month + "&numMins=" + objIsoMin[cmSyncMinIso.SelectedIndex].ValueMem
                                + "&sh=" + cmbSyncHourIso.Text + "&sm=" + cmbSyncMinIso.Text;

                            System.Diagnostics.Process.Start(url);
                        }
                    }
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Select a camera to create ISO image", APPLNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                logError("btnSyncGo_Click", ex);
            }
        }
        #endregion
        #region SyncPlayback Speed
        /// <summary>
        /// Each speed button sends a Search at its speed to every view, stores the code in SPEED so
        /// later direction changes reuse it, and shows it in the speed label.
        /// </summary>
        private void btnSlow_Click(object sender, System.EventArgs e)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Search, CommonLib.PlaybackSpeed.SpeedSlow);
            }
            SPEED = SLOW;
            lblSyncSpeed.Text = "Speed:(Slow)";
        }
        private void btnNormal_Click(object sender, System.EventArgs e)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Search, CommonLib.PlaybackSpeed.SpeedNormal);
            }
            SPEED = NORMAL;
            lblSyncSpeed.Text = "Speed:(Normal)";
        }

        private void btnFast_Click(object sender, System.EventArgs e)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Search, CommonLib.PlaybackSpeed.Speed2x);
            }
            SPEED = SPEED2X;
            lblSyncSpeed.Text = "Speed:(2X)";
        }

        private void btnFastest_Click(object sender, System.EventArgs e)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Search, CommonLib.PlaybackSpeed.Speed3x);
            }
            SPEED = SPEED3X;
            lblSyncSpeed.Text = "Speed:(3X)";
        }
        #endregion
        /// <summary>
        /// Resumes sync playback through PlayMode, which acts only when the stored mode is Pause.
        /// </summary>
        private void btnSyncPlay_Click(object sender, System.EventArgs e)
        {
            if (IsSyncPlayback)
            {
                PlayMode = Mode.Play;
                btnNextFrame_MultiCam.Enabled = true;
            }
        }
        #region GetSlotFill Status
        /// <summary>
        /// Returns false for a slot whose view has a null or empty NVR address and true once an
        /// address is set; errors are shown and return false.
        /// </summary>
        public bool IsSlotFilled(short pnSlotNo)
        {
            try
            {
                if ((pnSlotNo < (short)enumTotalCamera) && ((camViewArray[pnSlotNo].NVR_IPADDR == null) ||
                    (camViewArray[pnSlotNo].NVR_IPADDR.Length == 0)))
                {
                    return false;
                }
                return true;
            }
            catch (Exception e)
            {
                showError("IsSlotFilled: " + e.ToString());
                return false;
            }
        }
        #endregion
        #region To Change color of Playback Panel
        /// <summary>
        /// Keeps the sync bar's colour and background image matched to the control's own, including
        /// changes made through THEME.
        /// </summary>
        private void SyncPlayback_BackColorChanged(object sender, System.EventArgs e)
        {
            panelSyncBottom.BackColor = this.BackColor;
        }

        private void SyncPlayback_BackgroundImageChanged(object sender, System.EventArgs e)
        {
            panelSyncBottom.BackgroundImage = this.BackgroundImage;
        }
        #endregion
        #region SnapShots
        /// <summary>
        /// For each selected camera, MJPEG views open a snapshotTable URL at the view's current
        /// playback time and other codecs call the view's printContents. With no selection a
        /// warning is shown; errors are logged.
        /// </summary>
        private void btnSyncViewSnapShots_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (lbSyncCameras.SelectedItems.Count > 0)
                {
                    foreach (int iLbIndex in lbSyncCameras.SelectedIndices)
                    {
                        if (lbSyncCameras.Items[iLbIndex].ToString() != NOCAMERA)
                        {
                            if (camViewArray[iLbIndex].CurrVideoCodec.Equals(CommonLib.VideoCodec.MJPEG))
                            {
                                DateTime dtPbStarttime = camViewArray[iLbIndex].getCurrPlaybackTime();
                                string url = CommonLib.ProtocolPrefix + camViewArray[iLbIndex].NVR_IPADDR + "/vz-cgi/snapshotTable?camIndex="
                                    + camViewArray[iLbIndex].CAM_INDEX + "&year=" + dtPbStarttime.Year + "&month=" + dtPbStarttime.Month + "&day=" + dtPbStarttime.Day
                                    + "&hour=" + dtPbStarttime.Hour + "&minute=" + dtPbStarttime.Minute + "&second=" + dtPbStarttime.Second;

                                System.Diagnostics.Process.Start(url);
                            }
                            else
                            {
                                camViewArray[iLbIndex].printContents();
                            }
                        }
                    }
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Select a camera to view Snapshots", APPLNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                CommonLib.logError(ModuleName, "btnSyncViewSnapShots_Click", ex);
            }
        }
        #endregion
        #region Set Theme in Player
        /// <summary>
        /// Set Theme in Player
        /// </summary>
        public void setThemeinPlayer(short psiTheme)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                camViewArray[i].THEME = psiTheme;
            }
        }
        #endregion

        #region Set Playback Back Color
        public void setPlaybackBackColor(Color pColor)
        {
            try
            {
                for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
                {
                    camViewArray[i].BackColor = pColor;
                }
            }
            catch
            {
                showError("setPlaybackBackColor");
            }
        }

        #endregion
        #region Navigating Video
        /// <summary>
        /// Per-camera search from the date picker and the hour, minute and second combos, ten
        /// minutes long.
        /// </summary>
        private void btnSearch_Click(object sender, System.EventArgs e)
        {
            PbStartTime = new DateTime(dtTimePickStartDate.Value.Year, dtTimePickStartDate.Value.Month, dtTimePickStartDate.Value.Day, cmbHour.SelectedIndex, cmbMin.SelectedIndex, cmbSec.SelectedIndex);
            PlaybackVideo(PbStartTime, PbStartTime.AddMinutes(10));
        }

        /// <summary>
        /// A StartTime with year 1, as DateTime's default value has, is ignored. Starts every named
        /// slot when apply-all is on or there is one view, otherwise the slot selected in
        /// lbCameras. Each started slot is counted once in TotalRequestedVideo and marked Play;
        /// resetting cmbSpeed to "1 X" also sends a normal-speed Search to every slot.
        /// </summary>
        public void PlaybackVideo(DateTime StartTime, DateTime EndTime)
        {
            if (StartTime.Year > 1)
            {
                btnPause.Enabled = true;
                btnStop.Enabled = true;
                //For Combobox data
                cmbHourIso.SelectedIndex = cmbHour.SelectedIndex;
                cmbMinIso.SelectedIndex = cmbMin.SelectedIndex;
                cmbSpeed.SelectedIndex = NORMAL + 1;
                PlayDirection = Direction.Forward;
                if (APPLY_ALL.Equals(true) || camViewArray.Count.Equals(1))
                {
                    for (short i = 0; i < (short)enumTotalCamera; i++)
                    {
                        if (lbCameras.Items[i].ToString() != NOCAMERA)
                        {
                            camViewArray[i].setSearchParams(StartTime, EndTime, RecDest);
                            camViewArray[i].playVideo();
                            if (!requestVideoArray[i]) TotalRequestedVideo++;
                            requestVideoArray[i] = true;
                            SetPlayMode(i, Mode.Play);
                        }
                    }
                }
                else if (lbCameras.SelectedItems.Count > 0)
                {
                    camViewArray[lbCameras.SelectedIndex].setSearchParams(StartTime, EndTime, RecDest);
                    camViewArray[lbCameras.SelectedIndex].playVideo();
                    if (!requestVideoArray[lbCameras.SelectedIndex]) TotalRequestedVideo++;
                    requestVideoArray[lbCameras.SelectedIndex] = true;
                    SetPlayMode(lbCameras.SelectedIndex, Mode.Play);
                }
            }
        }

        /// <summary>
        /// Stops all slots or only the selected one by the same rule as pause; SetPlayMode clears
        /// each stopped slot's request flag.
        /// </summary>
        private void btnStop_Click(object sender, System.EventArgs e)
        {
            if (APPLY_ALL.Equals(true) || camViewArray.Count.Equals(1))
            {
                for (short i = 0; i < (short)enumTotalCamera; i++)
                {
                    SetPlayMode(i, Mode.Stop);
                    btnNextFrame_SingleCam.Enabled = false;
                }
            }
            else if (lbCameras.SelectedItems.Count > 0)
            {
                SetPlayMode(lbCameras.SelectedIndex, Mode.Stop);
            }
        }

        private void btnReverse_Click(object sender, System.EventArgs e)
        {
            PlayDirection = Direction.Reverse;
        }

        private void btnForward_Click(object sender, System.EventArgs e)
        {
            PlayDirection = Direction.Forward;
        }

        private void btnPause_Click(object sender, System.EventArgs e)
        {
            if (APPLY_ALL.Equals(true) || camViewArray.Count.Equals(1))
            {
                for (short i = 0; i < (short)enumTotalCamera; i++)
                {
                    SetPlayMode(i, Mode.Pause);
                    btnNextFrame_SingleCam.Enabled = true;
                }
            }
            else if (lbCameras.SelectedItems.Count > 0)
            {
                SetPlayMode(lbCameras.SelectedIndex, Mode.Pause);
            }
        }

        private void dtTimePickStartDate_ValueChanged(object sender, System.EventArgs e)
        {
            lblStartAt.Text = "Starting at: " + dtTimePickStartDate.Value.ToString();
        }

        /// <summary>
        /// Per-camera counterpart of btnSyncGo_Click, reading the per-camera date picker, ISO
        /// combos and lbCameras selection.
        /// </summary>
        private void btnGo_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (lbCameras.SelectedItems.Count > 0)
                {
                    foreach (int iLbIndex in lbCameras.SelectedIndices)
                    {
                        if (lbCameras.Items[iLbIndex].ToString() != NOCAMERA)
                        {
                            string url = CommonLib.ProtocolPrefix + camViewArray[iLbIndex].NVR_IPADDR + "/vz-cgi/createVZIso?camIndex="
                                + camViewArray[iLbIndex].CAM_INDEX + "&year=" + dtTimePickStartDate.Value.Year + "&day=" + dtTimePickStartDate.Value.Day
                                + "&month=" + dtTimePickStartDate.Value.Month + "&numMins=" + objIsoMin[cmMinIso.SelectedIndex].ValueMem
                                + "&sh=" + cmbHourIso.Text + "&sm=" + cmbMinIso.Text;
                            System.Diagnostics.Process.Start(url);
                        }
                    }
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Select a camera to create ISO image", APPLNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                logError("btnGo_Click", ex);
            }
        }
        #endregion
        #region Play Controls Click
        /// <summary>
        /// Sends Play to every slot through SetPlayMode, which resumes only slots that are paused,
        /// whatever apply-all says.
        /// </summary>
        private void btnPlay_Click(object sender, EventArgs e)
        {
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                SetPlayMode(i, Mode.Play);
                btnNextFrame_SingleCam.Enabled = false;
            }
        }
        #endregion
        #region View SnapShots
        /// <summary>
        /// Per-camera counterpart of the snapshot handler, using the selection in lbCameras.
        /// </summary>
        private void btnViewSnapShots_Click(object sender, EventArgs e)
        {
            try
            {
                if (lbCameras.SelectedItems.Count > 0)
                {
                    foreach (int iLbIndex in lbCameras.SelectedIndices)
                    {
                        if (lbCameras.Items[iLbIndex].ToString() != NOCAMERA)
                        {
                            if (camViewArray[iLbIndex].CurrVideoCodec.Equals(CommonLib.VideoCodec.MJPEG))
                            {
                                DateTime dtPbStarttime = camViewArray[iLbIndex].getCurrPlaybackTime();
                                string url = CommonLib.ProtocolPrefix + camViewArray[iLbIndex].NVR_IPADDR + "/vz-cgi/snapshotTable?camIndex="
                                    + camViewArray[iLbIndex].CAM_INDEX + "&year=" + dtPbStarttime.Year + "&month=" + dtPbStarttime.Month + "&day=" + dtPbStarttime.Day
                                    + "&hour=" + dtPbStarttime.Hour + "&minute=" + dtPbStarttime.Minute + "&second=" + dtPbStarttime.Second;

                                System.Diagnostics.Process.Start(url);
                            }
                            else
                            {
                                camViewArray[iLbIndex].printContents();
                            }
                        }
                    }
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Select a camera to view Snapshots", APPLNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                CommonLib.logError(ModuleName, "btnViewSnapShots_Click", ex);
            }
        }
        #endregion
        #region ISO
        /// <summary>
        /// Growing the bar to 120 pixels shows the ISO group, and drawVideoControl then recomputes
        /// DRAW_HEIGHT so the views shrink to fit; btnHide_Click reverses both steps.
        /// </summary>
        private void btnISO_Click(object sender, EventArgs e)
        {
            panelMulti.Height = 120;
            btnISO.Enabled = false;
            panelMultiFill.Visible = true;
            drawVideoControl();
        }

        private void btnHide_Click(object sender, EventArgs e)
        {
            panelMultiFill.Visible = false;
            panelMulti.Height = TOPHEIGHT;
            btnISO.Enabled = true;
            drawVideoControl();
        }
        #endregion

        /// <summary>
        /// Clears the highlight on every view, then highlights the selected one; with no selection
        /// no view stays highlighted.
        /// </summary>
        private void lbCameras_SelectedIndexChanged(object sender, EventArgs e)
        {
            for (short i = 0; i < (short)enumTotalCamera; i++)
            {
                camViewArray[i].showPlayerSelection(false);
            }
            if (lbCameras.SelectedIndex >= 0)
            {
                camViewArray[lbCameras.SelectedIndex].showPlayerSelection(true);
            }
        }

        /// <summary>
        /// The link's text holds the state and names the mode a click switches to: clicking "Apply
        /// All" sets APPLY_ALL and shows "Apply Selected", and clicking again reverses both.
        /// </summary>
        private void lnklblApply_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            switch (lnklblApply.Text)
            {
                case STRAPPLY_SELECTED:
                    APPLY_ALL = false;
                    lnklblApply.Text = STRAPPLY_ALL;
                    break;

                case STRAPPLY_ALL:
                    lnklblApply.Text = STRAPPLY_SELECTED;
                    APPLY_ALL = true;
                    break;
            }
        }

        private void cmbSpeed_SelectedIndexChanged(object sender, EventArgs e)
        {
            changeSpeed(cmbSpeed.SelectedIndex);
        }

        private void cmbSyncSpeed_SelectedIndexChanged(object sender, EventArgs e)
        {
            changeSpeed(cmbSyncSpeed.SelectedIndex);
        }

        /// <summary>
        /// Maps combo index 0 to 4 onto SLOW to SPEED4X, then sends a Search at that speed to every
        /// view. An index outside 0 to 4, such as -1 for an empty selection, keeps the previous
        /// SPEED and sends it again.
        /// </summary>
        private void changeSpeed(int piSelectedIndex)
        {
            switch (piSelectedIndex)
            {
                case 0:
                    SPEED = SLOW;
                    break;
                case 1:
                    SPEED = NORMAL;
                    break;
                case 2:
                    SPEED = SPEED2X;
                    break;
                case 3:
                    SPEED = SPEED3X;
                    break;
                case 4:
                    SPEED = SPEED4X;
                    break;
            }
            for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
            {
                camViewArray[i].issuePlaybackCommand(CommonLib.PlaybackCmd.Search, (CommonLib.PlaybackSpeed)SPEED);
            }
        }

        #region Populate Data in Combobox
        /// <summary>
        /// Fills all 14 entries; the Go handlers send ValueMem as the number of minutes.
        /// </summary>
        private void createIsoMinArray()
        {
            objIsoMin[0] = new IsoMin("1 min", 1);
            objIsoMin[1] = new IsoMin("2 min", 2);
            objIsoMin[2] = new IsoMin("3 min", 3);
            objIsoMin[3] = new IsoMin("4 min", 4);
            objIsoMin[4] = new IsoMin("5 min", 5);
            objIsoMin[5] = new IsoMin("10 min", 10);
            objIsoMin[6] = new IsoMin("15 min", 15);
            objIsoMin[7] = new IsoMin("20 min", 20);
            objIsoMin[8] = new IsoMin("30 min", 30);
            objIsoMin[9] = new IsoMin("45 min", 45);
            objIsoMin[10] = new IsoMin("60 min", 60);
            objIsoMin[11] = new IsoMin("75 min", 75);
            objIsoMin[12] = new IsoMin("90 min", 90);
            objIsoMin[13] = new IsoMin("120 min", 120);
        }
        #endregion
        private void btnNextFrame_Click(object sender, EventArgs e)
        {
            showNextFrameAllSlots();
        }
        /// <summary>
        /// Steps each view one frame; an exception ends the loop and is logged.
        /// </summary>
        public void showNextFrameAllSlots()
        {
            try
            {
                for (short i = FIRSTCAM; i < (short)enumTotalCamera; i++)
                {
                    camViewArray[i].showNextFrame();
                }
            }
            catch (Exception ex)
            {
                logError("showNextFrameAllSlots", ex);
            }
        }
        private void resetNextFrameAllSlots()
        {
            try
            {
                short i = FIRSTCAM;
                while (i < (short)enumTotalCamera)
                {
                    i++;
                }
            }
            catch (Exception ex)
            {
                logError("btnNextFrame_clicked", ex);
            }
        }

        /// <summary>
        /// Click handler of the single-view next-frame button, with the same effect as
        /// btnNextFrame_Click.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            showNextFrameAllSlots();
        }

        /// <summary>
        /// Same highlighting as lbCameras_SelectedIndexChanged, driven by the sync camera list.
        /// </summary>
        private void lbSyncCameras_SelectedIndexChanged(object sender, EventArgs e)
        {
            for (short i = 0; i < (short)enumTotalCamera; i++)
            {
                camViewArray[i].showPlayerSelection(false);
            }
            if (lbSyncCameras.SelectedIndex >= 0)
            {
                camViewArray[lbSyncCameras.SelectedIndex].showPlayerSelection(true);
            }
        }

        /// <summary>
        /// Member values equal the view counts, so casting to short gives the bound for every
        /// per-slot loop and createLayout can switch on the raw number.
        /// </summary>
        public enum NoOfCam
        {
            Zero = 0,
            One = 1,
            Two = 2,
            Four = 4,
            Nine = 9,
            Sixteen = 16
        }

        public enum Mode
        {
            Stop = 0,
            Play = 1,
            Pause = 2
        }

        public enum Direction
        {
            Reverse = -1,
            Forward = 1
        }
    }
}
