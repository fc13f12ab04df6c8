/*
 * Builds its layout in code and wires each button's Click to an anonymous delegate that raises one
 * of the public events. The event is checked for a subscriber at click time, so a click with none
 * is dropped. Playback commands carry the speed chosen in the combo box, mapped through Speeds by
 * index. The host shapes what is shown through initPlayBackMode, setCameraInfo, the label setters
 * and setViewMode. The constructor ends in the blank state, which holds until one of those is
 * called.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using PelneMex;

namespace MivibexRemoteControl
{
    /// <summary>
    /// The remote-control panel under ViewControl's video wall: playback transport, speed, single
    /// step and time jump for a playback slot; PTZ directions, zoom and presets for a live slot;
    /// date/time of the playing second; advanced settings and motion detection buttons. It only
    /// raises events: ViewControl sends them on to the current slot.
    /// </summary>
    public class RemoteControl : UserControl
    {
        /// <summary>
        /// Chooses which panel setViewMode shows; Blank also disables the Settings and Motion
        /// buttons.
        /// </summary>
        public enum ViewMode { Live, Playback, Blank }

        public delegate void SingleStepClickedHandler();
        public delegate void AdvancedSettingsClickedHandler();
        public delegate void MotionDetectionClickedHandler();
        public delegate void PlaybackPreviousTimePeriodClickedHandler();
        public delegate void PlaybackNextTimePeriodClickedHandler();
        public delegate void GotoPresetCmdIssuedHandler(int presetPosition);
        public delegate void SavePresetCmdIssuedHandler(int presetPosition);
        public delegate void PbCmdIssuedHandler(CommonLib.PlaybackCmd command, CommonLib.PlaybackSpeed speed);
        public delegate void PtzCmdIssuedHandler(CommonLib.PtzCmd command);
        public delegate void PbCmdTimeChangedHandler(DateTime ipDateTime);

        public event SingleStepClickedHandler SingleStepClicked;
        public event AdvancedSettingsClickedHandler AdvancedSettingsClicked;
        public event MotionDetectionClickedHandler MotionDetectionClicked;
        public event PlaybackPreviousTimePeriodClickedHandler PlaybackPreviousTimePeriodClicked;
        public event PlaybackNextTimePeriodClickedHandler PlaybackNextTimePeriodClicked;
        public event GotoPresetCmdIssuedHandler GotoPresetCmdIssued;
        public event SavePresetCmdIssuedHandler SavePresetCmdIssued;
        public event PbCmdIssuedHandler PbCmdIssued;
        public event PtzCmdIssuedHandler PtzCmdIssued;
        public event PbCmdTimeChangedHandler PbCmdTimeChangeIssued;

        // Speed choices in the order of the combo box, from the slowest.
        static readonly CommonLib.PlaybackSpeed[] Speeds = {
            CommonLib.PlaybackSpeed.SpeedSlow, CommonLib.PlaybackSpeed.SpeedNormal, CommonLib.PlaybackSpeed.Speed2x,
            CommonLib.PlaybackSpeed.Speed3x, CommonLib.PlaybackSpeed.Speed4x };

        /// <summary>
        /// The playback window as last passed to initPlayBackMode, stored even when the picker's
        /// range could not be set from it.
        /// </summary>
        DateTime mPbStartTime;
        DateTime mPbEndTime;

        PictureBox picLogo = new PictureBox();
        Label lblCamera = new Label();
        Label lblDate = new Label();
        Label lblTime = new Label();
        Panel panelPlayback = new Panel();
        Panel panelPtz = new Panel();
        Button btnReverse = new Button();
        Button btnPause = new Button();
        Button btnPlay = new Button();
        Button btnStep = new Button();
        Button btnPrevPeriod = new Button();
        Button btnNextPeriod = new Button();
        ComboBox cmbSpeed = new ComboBox();
        DateTimePicker dtpGoto = new DateTimePicker();
        Button btnGoto = new Button();
        Button btnUp = new Button();
        Button btnDown = new Button();
        Button btnLeft = new Button();
        Button btnRight = new Button();
        Button btnZoomIn = new Button();
        Button btnZoomOut = new Button();
        NumericUpDown numPreset = new NumericUpDown();
        Button btnGotoPreset = new Button();
        Button btnSavePreset = new Button();
        Button btnAdvanced = new Button();
        Button btnMotion = new Button();

        public RemoteControl()
        {
            picLogo.SetBounds(4, 34, 120, 40);
            picLogo.SizeMode = PictureBoxSizeMode.Zoom;
            lblCamera.SetBounds(4, 80, 120, 16);
            lblDate.SetBounds(4, 100, 120, 16);
            lblTime.SetBounds(4, 118, 120, 16);

            // Both panels share the same bounds, so they overlap and setViewMode keeps at most one
            // of them visible.
            panelPlayback.SetBounds(130, 34, 400, 120);
            // Buttons step 44 pixels along a row, so each 40-pixel button leaves a 4-pixel gap;
            // the period and step buttons raise their own events rather than PbCmdIssued.
            addButton(panelPlayback, btnPrevPeriod, "<<", 0, 0, delegate { if (PlaybackPreviousTimePeriodClicked != null) PlaybackPreviousTimePeriodClicked(); });
            addButton(panelPlayback, btnReverse, "<", 44, 0, delegate { raisePbCmd(CommonLib.PlaybackCmd.PlayReverse); });
            addButton(panelPlayback, btnPause, "||", 88, 0, delegate { raisePbCmd(CommonLib.PlaybackCmd.Pause); });
            addButton(panelPlayback, btnPlay, ">", 132, 0, delegate { raisePbCmd(CommonLib.PlaybackCmd.Play); });
            addButton(panelPlayback, btnStep, "|>", 176, 0, delegate { if (SingleStepClicked != null) SingleStepClicked(); });
            addButton(panelPlayback, btnNextPeriod, ">>", 220, 0, delegate { if (PlaybackNextTimePeriodClicked != null) PlaybackNextTimePeriodClicked(); });
            cmbSpeed.DropDownStyle = ComboBoxStyle.DropDownList;
            // Items must stay in the order of Speeds, because raisePbCmd and initPlayBackMode map
            // between the two by index alone.
            cmbSpeed.Items.AddRange(new object[] { "Slow", "Normal", "2X", "3X", "4X" });
            // Index 1 is "Normal", matching Speeds[1], SpeedNormal.
            cmbSpeed.SelectedIndex = 1;
            cmbSpeed.SetBounds(270, 0, 70, 24);
            // A new speed alone is sent as Search, the command that changes only the rate.
            cmbSpeed.SelectionChangeCommitted += delegate { raisePbCmd(CommonLib.PlaybackCmd.Search); };
            panelPlayback.Controls.Add(cmbSpeed);
            dtpGoto.Format = DateTimePickerFormat.Custom;
            dtpGoto.CustomFormat = "yyyy-MM-dd HH:mm:ss";
            dtpGoto.SetBounds(0, 40, 170, 24);
            panelPlayback.Controls.Add(dtpGoto);
            // Sends the picker's value, which initPlayBackMode keeps inside the playback window
            // when it can.
            addButton(panelPlayback, btnGoto, "Go", 176, 40, delegate { if (PbCmdTimeChangeIssued != null) PbCmdTimeChangeIssued(dtpGoto.Value); });

            panelPtz.SetBounds(130, 34, 400, 120);
            addButton(panelPtz, btnUp, "Up", 44, 0, delegate { raisePtzCmd(CommonLib.PtzCmd.MoveUp); });
            addButton(panelPtz, btnLeft, "Left", 0, 30, delegate { raisePtzCmd(CommonLib.PtzCmd.MoveLeft); });
            addButton(panelPtz, btnRight, "Right", 88, 30, delegate { raisePtzCmd(CommonLib.PtzCmd.MoveRight); });
            addButton(panelPtz, btnDown, "Down", 44, 60, delegate { raisePtzCmd(CommonLib.PtzCmd.MoveDown); });
            addButton(panelPtz, btnZoomIn, "Zoom+", 150, 0, delegate { raisePtzCmd(CommonLib.PtzCmd.ZoomIn); });
            addButton(panelPtz, btnZoomOut, "Zoom-", 150, 30, delegate { raisePtzCmd(CommonLib.PtzCmd.ZoomOut); });
            numPreset.SetBounds(210, 0, 50, 24);
            // Preset numbers run from 1 to 64 and are passed on as the box's value cast to int.
            numPreset.Minimum = 1;
            numPreset.Maximum = 64;
            panelPtz.Controls.Add(numPreset);
            addButton(panelPtz, btnGotoPreset, "Goto", 266, 0, delegate { if (GotoPresetCmdIssued != null) GotoPresetCmdIssued((int)numPreset.Value); });
            addButton(panelPtz, btnSavePreset, "Save", 310, 0, delegate { if (SavePresetCmdIssued != null) SavePresetCmdIssued((int)numPreset.Value); });

            // Added straight to this control instead of to a panel, so Settings and Motion stay on
            // screen in every mode; the wider width is applied after addButton's 40-pixel default.
            addButton(this, btnAdvanced, "Settings", 540, 34, delegate { if (AdvancedSettingsClicked != null) AdvancedSettingsClicked(); });
            btnAdvanced.Width = 100;
            addButton(this, btnMotion, "Motion", 540, 64, delegate { if (MotionDetectionClicked != null) MotionDetectionClicked(); });
            btnMotion.Width = 100;

            // Settings and Motion are not listed here because addButton has already added them to
            // this control.
            Controls.AddRange(new Control[] { picLogo, lblCamera, lblDate, lblTime, panelPlayback, panelPtz });
            Size = new Size(653, 158);
            clearAll();
        }

        /// <summary>
        /// Every button gets the same 40x24 flat size, and callers that need another width change
        /// it afterwards.
        /// </summary>
        void addButton(Control parent, Button btn, string text, int left, int top, EventHandler click)
        {
            btn.Text = text;
            btn.SetBounds(left, top, 40, 24);
            btn.FlatStyle = FlatStyle.Flat;
            btn.Click += click;
            parent.Controls.Add(btn);
        }

        void raisePbCmd(CommonLib.PlaybackCmd command)
        {
            if (PbCmdIssued != null)
            {
                // A SelectedIndex of -1, meaning nothing is chosen, is raised to 0 and gives
                // SpeedSlow; index 3, "3X", sends Speed3x.
                PbCmdIssued(command, Speeds[Math.Max(0, cmbSpeed.SelectedIndex)]);
            }
        }

        void raisePtzCmd(CommonLib.PtzCmd command)
        {
            if (PtzCmdIssued != null)
            {
                PtzCmdIssued(command);
            }
        }

        public Image LogoImage
        {
            get { return picLogo.Image; }
            set { picLogo.Image = value; }
        }

        public DateTime PbStartTime
        {
            get { return mPbStartTime; }
            set { mPbStartTime = value; }
        }

        public DateTime PbEndTime
        {
            get { return mPbEndTime; }
            set { mPbEndTime = value; }
        }

        /// <summary>
        /// Blank: no camera, no time, neither the playback nor the PTZ buttons.
        /// </summary>
        public void clearAll()
        {
            lblCamera.Text = "";
            lblDate.Text = "";
            lblTime.Text = "";
            // Going through setViewMode also disables Settings and Motion along with hiding both
            // panels.
            setViewMode(CommonLib.VideoCodec.MJPEG, ViewMode.Blank);
        }

        /// <summary>
        /// The playback window of the slot: the time jump stays inside it, and the speed box shows
        /// the slot's speed.
        /// </summary>
        public void initPlayBackMode(DateTime pdtStart, DateTime pdtEnd, CommonLib.PlaybackSpeed pSpeed, bool pbForward)
        {
            PbStartTime = pdtStart;
            PbEndTime = pdtEnd;
            // The picker's bounds change only for a window that is in order and fits the picker's
            // own limits; otherwise it keeps its previous range and value.
            if (pdtStart <= pdtEnd && pdtStart >= DateTimePicker.MinimumDateTime && pdtEnd <= DateTimePicker.MaximumDateTime)
            {
                // Widening to the full range first keeps each new bound from crossing an old one.
                // For example, moving from a 2021 window to a 2020 one, setting MaxDate directly
                // would fall below the old MinDate and throw. Moving from 2020 to 2021 fails the
                // same way if MinDate is set first above the old MaxDate.
                dtpGoto.MinDate = DateTimePicker.MinimumDateTime;
                dtpGoto.MaxDate = DateTimePicker.MaximumDateTime;
                dtpGoto.MaxDate = pdtEnd;
                dtpGoto.MinDate = pdtStart;
                // The jump target starts at the beginning of the window.
                dtpGoto.Value = pdtStart;
            }
            // A speed that is not in Speeds gives -1 and falls back to index 1, Normal.
            int iSpeed = Array.IndexOf(Speeds, pSpeed);
            cmbSpeed.SelectedIndex = (iSpeed < 0) ? 1 : iSpeed;
            // An orange border marks the button for the current direction of play, and a gray
            // border marks the other one.
            btnReverse.FlatAppearance.BorderColor = pbForward ? Color.Gray : Color.Orange;
            btnPlay.FlatAppearance.BorderColor = pbForward ? Color.Orange : Color.Gray;
        }

        /// <summary>
        /// The camera's name; PTZ directions, zoom and presets only for a camera with PTZ.
        /// </summary>
        public void setCameraInfo(string pstrCamName, CommonLib.EPtzType pPtzType)
        {
            lblCamera.Text = pstrCamName;
            // This sets only Enabled; whether the PTZ panel is visible at all is decided by
            // setViewMode.
            panelPtz.Enabled = pPtzType != CommonLib.EPtzType.None;
        }

        public void setDateLabelText(string pstrText)
        {
            lblDate.Text = pstrText;
        }

        public void setTimeLabelText(string pstrText)
        {
            lblTime.Text = pstrText;
        }

        /// <summary>
        /// Live shows the PTZ buttons, Playback the transport; Blank neither. Single step is
        /// offered for every codec the slot plays.
        /// </summary>
        public void setViewMode(CommonLib.VideoCodec pCodec, ViewMode pMode)
        {
            panelPtz.Visible = pMode == ViewMode.Live;
            panelPlayback.Visible = pMode == ViewMode.Playback;
            // Settings and Motion work in Live and Playback, but not in Blank.
            btnMotion.Enabled = btnAdvanced.Enabled = pMode != ViewMode.Blank;
        }
    }
}
