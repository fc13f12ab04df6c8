namespace com.mivibex.Playback
{
	partial class PelreTec
	{
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PelreTec));
			this.mPicThumbNail = new System.Windows.Forms.Panel();
			this.btnStop = new System.Windows.Forms.Button();
			this.btnFishEye = new System.Windows.Forms.Button();
			this.mPBConnectionProgress = new System.Windows.Forms.ProgressBar();
			this.lblTime = new System.Windows.Forms.Label();
			this.lblStatus = new System.Windows.Forms.Label();
			this.btnHide = new System.Windows.Forms.Button();
			this.grpBoxExportISO = new System.Windows.Forms.GroupBox();
			this.btnGo = new System.Windows.Forms.Button();
			this.lblColon = new System.Windows.Forms.Label();
			this.cmbMinIso = new System.Windows.Forms.ComboBox();
			this.cmbHourIso = new System.Windows.Forms.ComboBox();
			this.lblStartAt = new System.Windows.Forms.Label();
			this.cmMinIso = new System.Windows.Forms.ComboBox();
			this.lblExport = new System.Windows.Forms.Label();
			this.cmbSpeed = new System.Windows.Forms.ComboBox();
			this.btnForward = new System.Windows.Forms.Button();
			this.btnReverse = new System.Windows.Forms.Button();
			this.lblColon1 = new System.Windows.Forms.Label();
			this.cmbMin = new System.Windows.Forms.ComboBox();
			this.cmbHour = new System.Windows.Forms.ComboBox();
			this.btnPause = new System.Windows.Forms.Button();
			this.btnPlay = new System.Windows.Forms.Button();
			this.btnSearch = new System.Windows.Forms.Button();
			this.dtTimePickStartDate = new System.Windows.Forms.DateTimePicker();
			this.btnViewSnapShots = new System.Windows.Forms.Button();
			this.panelSearch = new System.Windows.Forms.Panel();
			this.panelPlayControls = new System.Windows.Forms.Panel();
			this.btnToggle = new System.Windows.Forms.Button();
			this.panelToolBar = new System.Windows.Forms.Panel();
			this.panelStatusBar = new System.Windows.Forms.Panel();
			this.btnSync = new System.Windows.Forms.Button();
			this.btnLiveVideo = new System.Windows.Forms.Button();
			this.panelTop = new System.Windows.Forms.Panel();
			this.panelISOControl = new System.Windows.Forms.Panel();
			this.btnISO = new System.Windows.Forms.Button();
			this.btnPrint = new System.Windows.Forms.Button();
			this.mLblStatus = new System.Windows.Forms.Label();
			this.imgListColors = new System.Windows.Forms.ImageList(this.components);
			this.imgListIcons = new System.Windows.Forms.ImageList(this.components);
			this.toolTipStrPb = new System.Windows.Forms.ToolTip(this.components);
			this.panelToolBar.SuspendLayout();
			this.panelTop.SuspendLayout();
			this.panelSearch.SuspendLayout();
			this.panelPlayControls.SuspendLayout();
			this.panelStatusBar.SuspendLayout();
			this.panelISOControl.SuspendLayout();
			this.grpBoxExportISO.SuspendLayout();
			this.SuspendLayout();
			// 
			// imgListColors
			// 
			this.imgListColors.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListColors.ImageStream")));
			this.imgListColors.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// imgListIcons
			// 
			this.imgListIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListIcons.ImageStream")));
			this.imgListIcons.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// panelToolBar
			// 
			this.panelToolBar.Controls.Add(this.panelTop);
			this.panelToolBar.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelToolBar.Location = new System.Drawing.Point(0, 0);
			this.panelToolBar.Name = "panelToolBar";
			this.panelToolBar.Size = new System.Drawing.Size(352, 26);
			this.panelToolBar.Visible = false;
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
			this.panelTop.Controls.Add(this.btnViewSnapShots);
			this.panelTop.Controls.Add(this.btnISO);
			this.panelTop.Controls.Add(this.btnPrint);
			this.panelTop.Controls.Add(this.btnFishEye);
			this.panelTop.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelTop.Location = new System.Drawing.Point(0, 0);
			this.panelTop.Name = "panelTop";
			this.panelTop.Size = new System.Drawing.Size(352, 26);
			// 
			// panelSearch
			// 
			this.panelSearch.Controls.Add(this.dtTimePickStartDate);
			this.panelSearch.Controls.Add(this.cmbHour);
			this.panelSearch.Controls.Add(this.lblColon);
			this.panelSearch.Controls.Add(this.cmbMin);
			this.panelSearch.Controls.Add(this.btnSearch);
			this.panelSearch.Location = new System.Drawing.Point(0, 0);
			this.panelSearch.Name = "panelSearch";
			this.panelSearch.Size = new System.Drawing.Size(200, 26);
			this.panelSearch.Visible = false;
			// 
			// dtTimePickStartDate
			// 
			this.dtTimePickStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtTimePickStartDate.Location = new System.Drawing.Point(2, 2);
			this.dtTimePickStartDate.Name = "dtTimePickStartDate";
			this.dtTimePickStartDate.Size = new System.Drawing.Size(84, 20);
			this.dtTimePickStartDate.ValueChanged += new System.EventHandler(this.dtTimePickStartDate_ValueChanged);
			this.dtTimePickStartDate.MouseLeave += new System.EventHandler(this.dtTimePickStartDate_MouseLeave);
			// 
			// cmbHour
			// 
			this.cmbHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbHour.Items.AddRange(new object[] {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"});
			this.cmbHour.Location = new System.Drawing.Point(88, 2);
			this.cmbHour.Name = "cmbHour";
			this.cmbHour.Size = new System.Drawing.Size(40, 21);
			this.cmbHour.MouseLeave += new System.EventHandler(this.cmbHour_MouseLeave);
			// 
			// lblColon
			// 
			this.lblColon.Location = new System.Drawing.Point(128, 5);
			this.lblColon.Name = "lblColon";
			this.lblColon.Size = new System.Drawing.Size(6, 16);
			this.lblColon.Text = ":";
			// 
			// cmbMin
			// 
			this.cmbMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbMin.Items.AddRange(new object[] {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "34", "35", "36", "37", "38", "39", "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", "50", "51", "52", "53", "54", "55", "56", "57", "58", "59"});
			this.cmbMin.Location = new System.Drawing.Point(134, 2);
			this.cmbMin.Name = "cmbMin";
			this.cmbMin.Size = new System.Drawing.Size(40, 21);
			this.cmbMin.MouseLeave += new System.EventHandler(this.cmbMin_MouseLeave);
			// 
			// btnSearch
			// 
			this.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnSearch.Location = new System.Drawing.Point(176, 2);
			this.btnSearch.Name = "btnSearch";
			this.btnSearch.Size = new System.Drawing.Size(24, 22);
			this.btnSearch.Text = "Go";
			this.toolTipStrPb.SetToolTip(this.btnSearch, "Search");
			this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
			this.btnSearch.MouseLeave += new System.EventHandler(this.btnSearch_MouseLeave);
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
			this.panelPlayControls.Size = new System.Drawing.Size(200, 26);
			// 
			// btnReverse
			// 
			this.btnReverse.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnReverse.Location = new System.Drawing.Point(2, 2);
			this.btnReverse.Name = "btnReverse";
			this.btnReverse.Size = new System.Drawing.Size(24, 22);
			this.btnReverse.Text = "<";
			this.toolTipStrPb.SetToolTip(this.btnReverse, "Reverse");
			this.btnReverse.Click += new System.EventHandler(this.btnReverse_Click);
			this.btnReverse.MouseLeave += new System.EventHandler(this.btnReverse_MouseLeave);
			// 
			// btnPlay
			// 
			this.btnPlay.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnPlay.Location = new System.Drawing.Point(26, 2);
			this.btnPlay.Name = "btnPlay";
			this.btnPlay.Size = new System.Drawing.Size(24, 22);
			this.btnPlay.Text = ">";
			this.toolTipStrPb.SetToolTip(this.btnPlay, "Play");
			this.btnPlay.Click += new System.EventHandler(this.btnPlay_Click);
			this.btnPlay.MouseLeave += new System.EventHandler(this.btnPlay_MouseLeave);
			// 
			// btnPause
			// 
			this.btnPause.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnPause.Location = new System.Drawing.Point(50, 2);
			this.btnPause.Name = "btnPause";
			this.btnPause.Size = new System.Drawing.Size(24, 22);
			this.btnPause.Text = "||";
			this.toolTipStrPb.SetToolTip(this.btnPause, "Pause");
			this.btnPause.Click += new System.EventHandler(this.btnPause_Click);
			this.btnPause.MouseLeave += new System.EventHandler(this.btnPause_MouseLeave);
			// 
			// btnStop
			// 
			this.btnStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnStop.Location = new System.Drawing.Point(74, 2);
			this.btnStop.Name = "btnStop";
			this.btnStop.Size = new System.Drawing.Size(24, 22);
			this.btnStop.Text = "[]";
			this.toolTipStrPb.SetToolTip(this.btnStop, "Stop");
			this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
			this.btnStop.MouseLeave += new System.EventHandler(this.btnStop_MouseLeave);
			// 
			// btnForward
			// 
			this.btnForward.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnForward.Location = new System.Drawing.Point(98, 2);
			this.btnForward.Name = "btnForward";
			this.btnForward.Size = new System.Drawing.Size(24, 22);
			this.btnForward.Text = ">>";
			this.toolTipStrPb.SetToolTip(this.btnForward, "Forward");
			this.btnForward.Click += new System.EventHandler(this.btnForward_Click);
			this.btnForward.MouseLeave += new System.EventHandler(this.btnForward_MouseLeave);
			// 
			// cmbSpeed
			// 
			this.cmbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbSpeed.Items.AddRange(new object[] {"Slow", "Normal", "2X", "3X", "4X", "5X"});
			this.cmbSpeed.Location = new System.Drawing.Point(124, 2);
			this.cmbSpeed.Name = "cmbSpeed";
			this.cmbSpeed.Size = new System.Drawing.Size(70, 21);
			this.cmbSpeed.SelectedIndexChanged += new System.EventHandler(this.cmbSpeed_SelectedIndexChanged);
			this.cmbSpeed.MouseLeave += new System.EventHandler(this.cmbSpeed_MouseLeave);
			// 
			// btnToggle
			// 
			this.btnToggle.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnToggle.Location = new System.Drawing.Point(202, 2);
			this.btnToggle.Name = "btnToggle";
			this.btnToggle.Size = new System.Drawing.Size(22, 22);
			this.btnToggle.Text = "<>";
			this.toolTipStrPb.SetToolTip(this.btnToggle, "Search / play controls");
			this.btnToggle.Click += new System.EventHandler(this.btnToggle_Click);
			this.btnToggle.MouseLeave += new System.EventHandler(this.btnToggle_MouseLeave);
			// 
			// btnLiveVideo
			// 
			this.btnLiveVideo.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnLiveVideo.Location = new System.Drawing.Point(224, 2);
			this.btnLiveVideo.Name = "btnLiveVideo";
			this.btnLiveVideo.Size = new System.Drawing.Size(22, 22);
			this.btnLiveVideo.Text = "L";
			this.toolTipStrPb.SetToolTip(this.btnLiveVideo, "Live video");
			this.btnLiveVideo.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnLiveVideo_MouseDown);
			this.btnLiveVideo.MouseLeave += new System.EventHandler(this.btnLiveVideo_MouseLeave);
			// 
			// btnSync
			// 
			this.btnSync.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnSync.Location = new System.Drawing.Point(246, 2);
			this.btnSync.Name = "btnSync";
			this.btnSync.Size = new System.Drawing.Size(22, 22);
			this.btnSync.Text = "S";
			this.toolTipStrPb.SetToolTip(this.btnSync, "Synchronize");
			this.btnSync.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnSync_MouseDown);
			this.btnSync.MouseLeave += new System.EventHandler(this.btnSync_MouseLeave);
			// 
			// btnViewSnapShots
			// 
			this.btnViewSnapShots.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnViewSnapShots.Location = new System.Drawing.Point(268, 2);
			this.btnViewSnapShots.Name = "btnViewSnapShots";
			this.btnViewSnapShots.Size = new System.Drawing.Size(22, 22);
			this.btnViewSnapShots.Text = "T";
			this.toolTipStrPb.SetToolTip(this.btnViewSnapShots, "Snapshots");
			this.btnViewSnapShots.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnViewSnapShots_MouseDown);
			this.btnViewSnapShots.MouseLeave += new System.EventHandler(this.btnViewSnapShots_MouseLeave);
			// 
			// btnISO
			// 
			this.btnISO.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnISO.Location = new System.Drawing.Point(290, 2);
			this.btnISO.Name = "btnISO";
			this.btnISO.Size = new System.Drawing.Size(22, 22);
			this.btnISO.Text = "I";
			this.toolTipStrPb.SetToolTip(this.btnISO, "Export ISO");
			this.btnISO.Click += new System.EventHandler(this.btnISO_Click);
			// 
			// btnPrint
			// 
			this.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnPrint.Location = new System.Drawing.Point(312, 2);
			this.btnPrint.Name = "btnPrint";
			this.btnPrint.Size = new System.Drawing.Size(22, 22);
			this.btnPrint.Text = "P";
			this.toolTipStrPb.SetToolTip(this.btnPrint, "Print");
			this.btnPrint.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnPrint_MouseDown);
			// 
			// btnFishEye
			// 
			this.btnFishEye.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnFishEye.Location = new System.Drawing.Point(334, 2);
			this.btnFishEye.Name = "btnFishEye";
			this.btnFishEye.Size = new System.Drawing.Size(18, 22);
			this.toolTipStrPb.SetToolTip(this.btnFishEye, "Fisheye");
			this.btnFishEye.MouseDown += new System.Windows.Forms.MouseEventHandler(this.btnFishEye_MouseDown);
			this.btnFishEye.ImageList = this.imgListIcons;
			// 
			// panelStatusBar
			// 
			this.panelStatusBar.Controls.Add(this.lblStatus);
			this.panelStatusBar.Controls.Add(this.lblTime);
			this.panelStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelStatusBar.Location = new System.Drawing.Point(0, 270);
			this.panelStatusBar.Name = "panelStatusBar";
			this.panelStatusBar.Size = new System.Drawing.Size(352, 18);
			// 
			// lblTime
			// 
			this.lblTime.BackColor = System.Drawing.Color.Transparent;
			this.lblTime.Location = new System.Drawing.Point(0, 0);
			this.lblTime.Name = "lblTime";
			this.lblTime.Size = new System.Drawing.Size(352, 16);
			this.lblTime.Text = "Ready ";
			// 
			// lblStatus
			// 
			this.lblStatus.BackColor = System.Drawing.Color.Transparent;
			this.lblStatus.Dock = System.Windows.Forms.DockStyle.Right;
			this.lblStatus.Location = new System.Drawing.Point(272, 0);
			this.lblStatus.Name = "lblStatus";
			this.lblStatus.Size = new System.Drawing.Size(80, 18);
			// 
			// panelISOControl
			// 
			this.panelISOControl.Controls.Add(this.grpBoxExportISO);
			this.panelISOControl.Location = new System.Drawing.Point(40, 60);
			this.panelISOControl.Name = "panelISOControl";
			this.panelISOControl.Size = new System.Drawing.Size(260, 110);
			this.panelISOControl.Visible = false;
			// 
			// grpBoxExportISO
			// 
			this.grpBoxExportISO.Controls.Add(this.lblExport);
			this.grpBoxExportISO.Controls.Add(this.lblStartAt);
			this.grpBoxExportISO.Controls.Add(this.cmbHourIso);
			this.grpBoxExportISO.Controls.Add(this.lblColon1);
			this.grpBoxExportISO.Controls.Add(this.cmbMinIso);
			this.grpBoxExportISO.Controls.Add(this.cmMinIso);
			this.grpBoxExportISO.Controls.Add(this.btnGo);
			this.grpBoxExportISO.Controls.Add(this.btnHide);
			this.grpBoxExportISO.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grpBoxExportISO.Location = new System.Drawing.Point(0, 0);
			this.grpBoxExportISO.Name = "grpBoxExportISO";
			this.grpBoxExportISO.Size = new System.Drawing.Size(260, 110);
			this.grpBoxExportISO.TabStop = false;
			this.grpBoxExportISO.Text = "Export ISO";
			// 
			// lblExport
			// 
			this.lblExport.Location = new System.Drawing.Point(8, 20);
			this.lblExport.Name = "lblExport";
			this.lblExport.Size = new System.Drawing.Size(60, 16);
			this.lblExport.Text = "Start at";
			// 
			// lblStartAt
			// 
			this.lblStartAt.Location = new System.Drawing.Point(8, 84);
			this.lblStartAt.Name = "lblStartAt";
			this.lblStartAt.Size = new System.Drawing.Size(244, 16);
			this.lblStartAt.Text = "From: ";
			// 
			// cmbHourIso
			// 
			this.cmbHourIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbHourIso.Items.AddRange(new object[] {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"});
			this.cmbHourIso.Location = new System.Drawing.Point(70, 18);
			this.cmbHourIso.Name = "cmbHourIso";
			this.cmbHourIso.Size = new System.Drawing.Size(40, 21);
			// 
			// lblColon1
			// 
			this.lblColon1.Location = new System.Drawing.Point(110, 21);
			this.lblColon1.Name = "lblColon1";
			this.lblColon1.Size = new System.Drawing.Size(6, 16);
			this.lblColon1.Text = ":";
			// 
			// cmbMinIso
			// 
			this.cmbMinIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbMinIso.Items.AddRange(new object[] {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "34", "35", "36", "37", "38", "39", "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", "50", "51", "52", "53", "54", "55", "56", "57", "58", "59"});
			this.cmbMinIso.Location = new System.Drawing.Point(116, 18);
			this.cmbMinIso.Name = "cmbMinIso";
			this.cmbMinIso.Size = new System.Drawing.Size(40, 21);
			// 
			// cmMinIso
			// 
			this.cmMinIso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmMinIso.Items.AddRange(new object[] {"1 min", "2 min", "3 min", "4 min", "5 min", "10 min", "15 min", "20 min", "30 min", "45 min", "60 min", "75 min", "90 min", "120 min"});
			this.cmMinIso.Location = new System.Drawing.Point(70, 48);
			this.cmMinIso.Name = "cmMinIso";
			this.cmMinIso.Size = new System.Drawing.Size(86, 21);
			// 
			// btnGo
			// 
			this.btnGo.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnGo.Location = new System.Drawing.Point(170, 18);
			this.btnGo.Name = "btnGo";
			this.btnGo.Size = new System.Drawing.Size(36, 22);
			this.btnGo.Text = "Go";
			this.btnGo.Click += new System.EventHandler(this.btnGo_Click);
			this.btnGo.MouseLeave += new System.EventHandler(this.btnGo_MouseLeave);
			// 
			// btnHide
			// 
			this.btnHide.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnHide.Location = new System.Drawing.Point(170, 48);
			this.btnHide.Name = "btnHide";
			this.btnHide.Size = new System.Drawing.Size(36, 22);
			this.btnHide.Text = "Hide";
			this.btnHide.Click += new System.EventHandler(this.btnHide_Click);
			// 
			// mPicThumbNail
			// 
			this.mPicThumbNail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.mPicThumbNail.Cursor = System.Windows.Forms.Cursors.Hand;
			this.mPicThumbNail.Location = new System.Drawing.Point(0, 0);
			this.mPicThumbNail.Name = "mPicThumbNail";
			this.mPicThumbNail.Size = new System.Drawing.Size(70, 57);
			this.mPicThumbNail.Visible = false;
			this.mPicThumbNail.Paint += new System.Windows.Forms.PaintEventHandler(this.mPicThumbNail_Paint);
			this.mPicThumbNail.MouseLeave += new System.EventHandler(this.mPicThumbNail_MouseLeave);
			// 
			// mPBConnectionProgress
			// 
			this.mPBConnectionProgress.Location = new System.Drawing.Point(40, 250);
			this.mPBConnectionProgress.Name = "mPBConnectionProgress";
			this.mPBConnectionProgress.Size = new System.Drawing.Size(117, 20);
			this.mPBConnectionProgress.Visible = false;
			// 
			// mLblStatus
			// 
			this.mLblStatus.ForeColor = System.Drawing.Color.White;
			this.mLblStatus.Location = new System.Drawing.Point(0, 0);
			this.mLblStatus.Name = "mLblStatus";
			this.mLblStatus.Size = new System.Drawing.Size(352, 288);
			this.mLblStatus.Text = "Ready";
			this.mLblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.mLblStatus.MouseDown += new System.Windows.Forms.MouseEventHandler(this.mLblStatus_MouseDown);
			// 
			// PelreTec
			// 
			this.BackColor = System.Drawing.Color.Black;
			this.Controls.Add(this.panelISOControl);
			this.Controls.Add(this.mPicThumbNail);
			this.Controls.Add(this.mPBConnectionProgress);
			this.Controls.Add(this.panelToolBar);
			this.Controls.Add(this.panelStatusBar);
			this.Controls.Add(this.mLblStatus);
			this.Cursor = System.Windows.Forms.Cursors.Hand;
			this.Name = "PelreTec";
			this.Size = new System.Drawing.Size(352, 288);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.PelreTec_Paint);
			this.SizeChanged += new System.EventHandler(this.PelreTec_SizeChanged);
			this.MouseLeave += new System.EventHandler(this.PelreTec_MouseLeave);
			this.DragDrop += new System.Windows.Forms.DragEventHandler(this.PelreTec_DragDrop);
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.handleKeyUp);
			this.onCustomMouseEnter += new System.EventHandler(this.PelreTec_onCustomMouseEnter);
			this.onCustomMouseLeave += new System.EventHandler(this.PelreTec_onCustomMouseLeave);
			this.onCustomMouseClicked += new System.Windows.Forms.MouseEventHandler(this.PelreTec_PlaybackMouseDown);
			this.PlaybackMouseDown += new System.Windows.Forms.MouseEventHandler(this.PelreTec_PlaybackMouseDown);
			this.onEndTimeCustomReached += new com.mivibex.Playback.EndTimeReachedDelegate(this.PelreTec_onEndTimeCustomReached);
			this.grpBoxExportISO.ResumeLayout(false);
			this.panelISOControl.ResumeLayout(false);
			this.panelStatusBar.ResumeLayout(false);
			this.panelPlayControls.ResumeLayout(false);
			this.panelSearch.ResumeLayout(false);
			this.panelTop.ResumeLayout(false);
			this.panelToolBar.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion
	}
}
