namespace PelneMex.VideoControls
{
    partial class ADMpegVideo
    {
        #region Component Designer generated code

        /// <summary>
        /// Creates the child controls declared in ADMpegVideo.Declarations.cs (Controls region), the two ImageLists,
        /// the decoder and the recording downloader, and wires their handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ADMpegVideo));
            this.imgListColors = new System.Windows.Forms.ImageList(this.components);
            this.imgListIcons = new System.Windows.Forms.ImageList(this.components);
            this.toolTipStrPb = new System.Windows.Forms.ToolTip(this.components);
            this.panelToolBar = new System.Windows.Forms.Panel();
            this.panelTop = new System.Windows.Forms.Panel();
            this.panelPlayControls = new System.Windows.Forms.Panel();
            this.btnReverse = new System.Windows.Forms.Button();
            this.btnPlay = new System.Windows.Forms.Button();
            this.btnPause = new System.Windows.Forms.Button();
            this.btnStop = new System.Windows.Forms.Button();
            this.btnForward = new System.Windows.Forms.Button();
            this.cmbSpeed = new System.Windows.Forms.ComboBox();
            this.panelSearch = new System.Windows.Forms.Panel();
            this.dtTimePickStartDate = new System.Windows.Forms.DateTimePicker();
            this.cmbHour = new System.Windows.Forms.ComboBox();
            this.lblColon1 = new System.Windows.Forms.Label();
            this.cmbMin = new System.Windows.Forms.ComboBox();
            this.btnSearch = new System.Windows.Forms.Button();
            this.btnToggle = new System.Windows.Forms.Button();
            this.btnLiveVideo = new System.Windows.Forms.Button();
            this.btnSync = new System.Windows.Forms.Button();
            this.btnISO = new System.Windows.Forms.Button();
            this.btnViewSnapShots = new System.Windows.Forms.Button();
            this.btnPrint = new System.Windows.Forms.Button();
            this.btnFishEye = new System.Windows.Forms.Button();
            this.panelISOControl = new System.Windows.Forms.Panel();
            this.grpBoxExportISO = new System.Windows.Forms.GroupBox();
            this.lblExport = new System.Windows.Forms.Label();
            this.cmMinIso = new System.Windows.Forms.ComboBox();
            this.lblStartAt = new System.Windows.Forms.Label();
            this.cmbHourIso = new System.Windows.Forms.ComboBox();
            this.lblColon = new System.Windows.Forms.Label();
            this.cmbMinIso = new System.Windows.Forms.ComboBox();
            this.btnGo = new System.Windows.Forms.Button();
            this.btnHide = new System.Windows.Forms.Button();
            this.panelStatusBar = new System.Windows.Forms.Panel();
            this.lblStatus = new System.Windows.Forms.Label();
            this.lblTime = new System.Windows.Forms.Label();
            this.mLblStatus = new System.Windows.Forms.Label();
            this.mPicThumbNail = new System.Windows.Forms.Panel();
            this.mPBConnectionProgress = new System.Windows.Forms.ProgressBar();
            this.veMpeg4DecoderCtrl1 = new PelneMex.VideoControls.VEMpeg4DecoderCtrl();
            this.MPEGFileDwnld = new com.mivibex.Download.MivibexRecorder();
            this.panelToolBar.SuspendLayout();
            this.panelTop.SuspendLayout();
            this.panelPlayControls.SuspendLayout();
            this.panelSearch.SuspendLayout();
            this.panelISOControl.SuspendLayout();
            this.grpBoxExportISO.SuspendLayout();
            this.panelStatusBar.SuspendLayout();
            this.SuspendLayout();
            // 
            // imgListColors: 0 steel gray, 1 aqua blue, 2 steel gray selected, 3 aqua blue selected
            // 
            this.imgListColors.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListColors.ImageStream")));
            this.imgListColors.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // imgListIcons: ICON_NOFISHEYE, ICON_HORIZ_FISHEYE, ICON_DOME_FISHEYE
            // 
            this.imgListIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListIcons.ImageStream")));
            this.imgListIcons.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // panelToolBar: 20 high with the top row, 65 with the ISO export row (btnISO_Click)
            // 
            this.panelToolBar.BackColor = System.Drawing.Color.LightGray;
            this.panelToolBar.Controls.Add(this.panelISOControl);
            this.panelToolBar.Controls.Add(this.panelTop);
            this.panelToolBar.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelToolBar.Name = "panelToolBar";
            this.panelToolBar.Size = new System.Drawing.Size(320, 20);
            this.panelToolBar.MouseLeave += new System.EventHandler(this.panelToolBar_MouseLeave);
            // 
            // panelTop
            // 
            this.panelTop.BackColor = System.Drawing.Color.Transparent;
            this.panelTop.Controls.Add(this.panelPlayControls);
            this.panelTop.Controls.Add(this.panelSearch);
            this.panelTop.Controls.Add(this.btnToggle);
            this.panelTop.Controls.Add(this.btnLiveVideo);
            this.panelTop.Controls.Add(this.btnSync);
            this.panelTop.Controls.Add(this.btnISO);
            this.panelTop.Controls.Add(this.btnViewSnapShots);
            this.panelTop.Controls.Add(this.btnPrint);
            this.panelTop.Controls.Add(this.btnFishEye);
            this.panelTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelTop.Name = "panelTop";
            this.panelTop.Size = new System.Drawing.Size(320, 20);
            // 
            // panelPlayControls
            // 
            this.panelPlayControls.Controls.Add(this.btnReverse);
            this.panelPlayControls.Controls.Add(this.btnPlay);
            this.panelPlayControls.Controls.Add(this.btnPause);
            this.panelPlayControls.Controls.Add(this.btnStop);
            this.panelPlayControls.Controls.Add(this.btnForward);
            this.panelPlayControls.Controls.Add(this.cmbSpeed);
            this.panelPlayControls.Location = new System.Drawing.Point(0, 0);
            this.panelPlayControls.Name = "panelPlayControls";
            this.panelPlayControls.Size = new System.Drawing.Size(175, 20);
            SetButton(this.btnReverse, "btnReverse", "<<", 0, 25);
            this.btnReverse.Click += new System.EventHandler(this.btnReverse_Click);
            this.btnReverse.MouseLeave += new System.EventHandler(this.btnReverse_MouseLeave);
            SetButton(this.btnPlay, "btnPlay", ">", 25, 20);
            this.btnPlay.Enabled = false;
            this.btnPlay.Click += new System.EventHandler(this.btnPlay_Click);
            this.btnPlay.MouseLeave += new System.EventHandler(this.btnPlay_MouseLeave);
            SetButton(this.btnPause, "btnPause", "||", 45, 20);
            this.btnPause.Click += new System.EventHandler(this.btnPause_Click);
            this.btnPause.MouseLeave += new System.EventHandler(this.btnPause_MouseLeave);
            SetButton(this.btnStop, "btnStop", "[]", 65, 20);
            this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
            this.btnStop.MouseLeave += new System.EventHandler(this.btnStop_MouseLeave);
            SetButton(this.btnForward, "btnForward", ">>", 85, 25);
            this.btnForward.Enabled = false;
            this.btnForward.Click += new System.EventHandler(this.btnForward_Click);
            this.btnForward.MouseLeave += new System.EventHandler(this.btnForward_MouseLeave);
            // 
            // cmbSpeed: index = CURRSPEED + 1
            // 
            this.cmbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSpeed.Items.AddRange(new object[] { "Slow", "Normal", "2X", "3X", "4X", "5X" });
            this.cmbSpeed.Location = new System.Drawing.Point(112, 0);
            this.cmbSpeed.Name = "cmbSpeed";
            this.cmbSpeed.Size = new System.Drawing.Size(62, 20);
            this.cmbSpeed.SelectedIndexChanged += new System.EventHandler(this.cmbSpeed_SelectedIndexChanged);
            this.cmbSpeed.MouseLeave += new System.EventHandler(this.cmbSpeed_MouseLeave);
            // 
            // panelSearch
            // 
            this.panelSearch.Controls.Add(this.dtTimePickStartDate);
            this.panelSearch.Controls.Add(this.cmbHour);
            this.panelSearch.Controls.Add(this.lblColon1);
            this.panelSearch.Controls.Add(this.cmbMin);
            this.panelSearch.Controls.Add(this.btnSearch);
            this.panelSearch.Location = new System.Drawing.Point(0, 0);
            this.panelSearch.Name = "panelSearch";
            this.panelSearch.Size = new System.Drawing.Size(175, 20);
            this.panelSearch.Visible = false;
            this.dtTimePickStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtTimePickStartDate.Location = new System.Drawing.Point(0, 0);
            this.dtTimePickStartDate.Name = "dtTimePickStartDate";
            this.dtTimePickStartDate.Size = new System.Drawing.Size(80, 20);
            this.dtTimePickStartDate.ValueChanged += new System.EventHandler(this.dtTimePickStartDate_ValueChanged);
            this.dtTimePickStartDate.MouseLeave += new System.EventHandler(this.dtTimePickStartDate_MouseLeave);
            SetCombo(this.cmbHour, "cmbHour", 24, 80);
            this.cmbHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbHour.MouseLeave += new System.EventHandler(this.cmbHour_MouseLeave);
            SetLabel(this.lblColon1, "lblColon1", ":", 118, 6);
            SetCombo(this.cmbMin, "cmbMin", 60, 124);
            this.cmbMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbMin.MouseLeave += new System.EventHandler(this.cmbMin_MouseLeave);
            SetButton(this.btnSearch, "btnSearch", "Go", 162, 13);
            this.btnSearch.MouseLeave += new System.EventHandler(this.btnSearch_MouseLeave);
            // 
            // the right-hand buttons
            // 
            SetButton(this.btnToggle, "btnToggle", "T", 175, 18);
            this.btnToggle.Visible = false;
            this.btnToggle.Click += new System.EventHandler(this.btnToggle_Click);
            this.btnToggle.MouseLeave += new System.EventHandler(this.btnToggle_MouseLeave);
            SetButton(this.btnLiveVideo, "btnLiveVideo", "L", 193, 18);
            this.btnLiveVideo.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnLiveVideo_MouseDown);
            this.btnLiveVideo.MouseLeave += new System.EventHandler(this.btnLiveVideo_MouseLeave);
            SetButton(this.btnSync, "btnSync", "S", 211, 18);
            this.btnSync.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnSync_MouseDown);
            this.btnSync.MouseLeave += new System.EventHandler(this.btnSync_MouseLeave);
            SetButton(this.btnISO, "btnISO", "I", 229, 18);
            this.btnISO.Click += new System.EventHandler(this.btnISO_Click);
            SetButton(this.btnViewSnapShots, "btnViewSnapShots", "V", 247, 18);
            this.btnViewSnapShots.Click += new System.EventHandler(this.btnViewSnapShots_Click);
            this.btnViewSnapShots.MouseLeave += new System.EventHandler(this.btnViewSnapShots_MouseLeave);
            SetButton(this.btnPrint, "btnPrint", "P", 265, 18);
            this.btnPrint.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnPrint_MouseDown);
            SetButton(this.btnFishEye, "btnFishEye", "", 283, 18);
            this.btnFishEye.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnFishEye_MouseDown);
            this.toolTipStrPb.SetToolTip(this.btnToggle, "Search / play controls");
            this.toolTipStrPb.SetToolTip(this.btnLiveVideo, "Live video");
            this.toolTipStrPb.SetToolTip(this.btnSync, "Synchronize");
            this.toolTipStrPb.SetToolTip(this.btnISO, "Export ISO");
            this.toolTipStrPb.SetToolTip(this.btnViewSnapShots, "Snapshots");
            this.toolTipStrPb.SetToolTip(this.btnPrint, "Print");
            this.toolTipStrPb.SetToolTip(this.btnFishEye, "Fisheye view");
            // 
            // panelISOControl, grpBoxExportISO: the createVZIso row
            // 
            this.panelISOControl.Controls.Add(this.grpBoxExportISO);
            this.panelISOControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelISOControl.Name = "panelISOControl";
            this.grpBoxExportISO.Controls.Add(this.lblExport);
            this.grpBoxExportISO.Controls.Add(this.cmMinIso);
            this.grpBoxExportISO.Controls.Add(this.lblStartAt);
            this.grpBoxExportISO.Controls.Add(this.cmbHourIso);
            this.grpBoxExportISO.Controls.Add(this.lblColon);
            this.grpBoxExportISO.Controls.Add(this.cmbMinIso);
            this.grpBoxExportISO.Controls.Add(this.btnGo);
            this.grpBoxExportISO.Controls.Add(this.btnHide);
            this.grpBoxExportISO.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grpBoxExportISO.Name = "grpBoxExportISO";
            this.grpBoxExportISO.Text = "Export ISO";
            SetLabel(this.lblExport, "lblExport", "Length:", 4, 44);
            this.lblExport.Top = 18;
            this.cmMinIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmMinIso.Items.AddRange(new object[] { "1 min", "2 min", "3 min", "4 min", "5 min", "10 min", "15 min",
                "20 min", "30 min", "45 min", "60 min", "75 min", "90 min", "120 min" });
            this.cmMinIso.Location = new System.Drawing.Point(48, 16);
            this.cmMinIso.Name = "cmMinIso";
            this.cmMinIso.Size = new System.Drawing.Size(64, 20);
            SetLabel(this.lblStartAt, "lblStartAt", "From:", 116, 100);
            this.lblStartAt.Top = 18;
            SetCombo(this.cmbHourIso, "cmbHourIso", 24, 216);
            this.cmbHourIso.Top = 16;
            SetLabel(this.lblColon, "lblColon", ":", 254, 6);
            this.lblColon.Top = 18;
            SetCombo(this.cmbMinIso, "cmbMinIso", 60, 260);
            this.cmbMinIso.Top = 16;
            SetButton(this.btnGo, "btnGo", "Go", 300, 28);
            this.btnGo.Top = 16;
            this.btnGo.Click += new System.EventHandler(this.btnGo_Click);
            this.btnGo.MouseLeave += new System.EventHandler(this.btnGo_MouseLeave);
            SetButton(this.btnHide, "btnHide", "Hide", 330, 36);
            this.btnHide.Top = 16;
            this.btnHide.Click += new System.EventHandler(this.btnHide_Click);
            // 
            // panelStatusBar: lblTime (camera and time) over lblStatus (debug text)
            // 
            this.panelStatusBar.BackColor = System.Drawing.Color.LightGray;
            this.panelStatusBar.Controls.Add(this.lblStatus);
            this.panelStatusBar.Controls.Add(this.lblTime);
            this.panelStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelStatusBar.Name = "panelStatusBar";
            this.panelStatusBar.Size = new System.Drawing.Size(320, 32);
            this.lblTime.BackColor = System.Drawing.Color.Transparent;
            this.lblTime.Name = "lblTime";
            this.lblTime.Size = new System.Drawing.Size(320, 16);
            this.lblStatus.BackColor = System.Drawing.Color.Transparent;
            this.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.MouseHover += new System.EventHandler(this.lblStatus_MouseHover);
            // 
            // mLblStatus: the message over the whole picture (showStatus)
            // 
            this.mLblStatus.ForeColor = System.Drawing.Color.Black;
            this.mLblStatus.Name = "mLblStatus";
            this.mLblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.mLblStatus.MouseDown += new System.Windows.Forms.MouseEventHandler(this.mLblStatus_MouseDown);
            // 
            // mPicThumbNail: the digital PTZ overview
            // 
            this.mPicThumbNail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.mPicThumbNail.Name = "mPicThumbNail";
            this.mPicThumbNail.Visible = false;
            this.mPicThumbNail.MouseLeave += new System.EventHandler(this.mPicThumbNail_MouseLeave);
            this.mPBConnectionProgress.Name = "mPBConnectionProgress";
            this.mPBConnectionProgress.Visible = false;
            // 
            // veMpeg4DecoderCtrl1 and MPEGFileDwnld work behind the picture and are not shown
            // 
            this.veMpeg4DecoderCtrl1.Name = "veMpeg4DecoderCtrl1";
            this.veMpeg4DecoderCtrl1.Visible = false;
            this.MPEGFileDwnld.Name = "MPEGFileDwnld";
            this.MPEGFileDwnld.Visible = false;
            this.MPEGFileDwnld.OnDownloadComplete += new com.mivibex.Download.MivibexRecorder.DownloadCompleteHandler(this.MPEGFileDwnld_OnDownloadComplete);
            this.MPEGFileDwnld.OnFileDownloadedToDisk += new com.mivibex.Download.MivibexRecorder.FileDownloadedToDiskHandlerDelegate(this.MPEGFileDwnld_OnFileDownloadedToDisk);
            this.MPEGFileDwnld.OnErrorOccured += new com.mivibex.Download.MivibexRecorder.ErrorOccuredHandler(this.MPEGFileDwnld_OnErrorOccured);
            // 
            // ADMpegVideo
            // 
            this.BackColor = System.Drawing.Color.FromArgb(224, 224, 224);
            this.Controls.Add(this.mPicThumbNail);
            this.Controls.Add(this.mPBConnectionProgress);
            this.Controls.Add(this.mLblStatus);
            this.Controls.Add(this.panelToolBar);
            this.Controls.Add(this.panelStatusBar);
            this.Controls.Add(this.veMpeg4DecoderCtrl1);
            this.Controls.Add(this.MPEGFileDwnld);
            this.Name = "ADMpegVideo";
            this.Size = new System.Drawing.Size(320, 240);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.ADMpegVideo_Paint);
            this.SizeChanged += new System.EventHandler(this.ADMpegVideo_SizeChanged);
            this.MouseLeave += new System.EventHandler(this.ADMpegVideo_MouseLeave);
            this.grpBoxExportISO.ResumeLayout(false);
            this.panelISOControl.ResumeLayout(false);
            this.panelSearch.ResumeLayout(false);
            this.panelPlayControls.ResumeLayout(false);
            this.panelTop.ResumeLayout(false);
            this.panelToolBar.ResumeLayout(false);
            this.panelStatusBar.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private static void SetButton(System.Windows.Forms.Button button, string name, string text, int left, int width)
        {
            button.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            button.Location = new System.Drawing.Point(left, 0);
            button.Name = name;
            button.Size = new System.Drawing.Size(width, 20);
            button.Text = text;
        }

        private static void SetCombo(System.Windows.Forms.ComboBox combo, string name, int count, int left)
        {
            for (int i = 0; i < count; i++)
                combo.Items.Add(i.ToString("00"));
            combo.Location = new System.Drawing.Point(left, 0);
            combo.Name = name;
            combo.Size = new System.Drawing.Size(38, 20);
        }

        private static void SetLabel(System.Windows.Forms.Label label, string name, string text, int left, int width)
        {
            label.Location = new System.Drawing.Point(left, 3);
            label.Name = name;
            label.Size = new System.Drawing.Size(width, 14);
            label.Text = text;
        }

        #endregion
    }
}
