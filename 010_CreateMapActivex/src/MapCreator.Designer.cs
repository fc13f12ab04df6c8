using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading;
using System.Net.Sockets;

using ZTreeViewControl;
using DrareRa;
using ZTreeViewSearch;

namespace CreateMapActivex
{
	public partial class MapCreator : System.Windows.Forms.UserControl
	{
		#region InitializeComponent
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MapCreator));
			System.Windows.Forms.ListViewItem listViewItem1 = new System.Windows.Forms.ListViewItem(new string[] {
																													 "NORTH"}, 1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold));
			System.Windows.Forms.ListViewItem listViewItem2 = new System.Windows.Forms.ListViewItem(new string[] {
																													 "NORTH EAST"}, 1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold));
			System.Windows.Forms.ListViewItem listViewItem3 = new System.Windows.Forms.ListViewItem(new string[] {
																													 "EAST"}, 1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold));
			System.Windows.Forms.ListViewItem listViewItem4 = new System.Windows.Forms.ListViewItem(new string[] {
																													 "SOUTH EAST"}, 1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold));
			System.Windows.Forms.ListViewItem listViewItem5 = new System.Windows.Forms.ListViewItem(new string[] {
																													 "SOUTH"}, 1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold));
			System.Windows.Forms.ListViewItem listViewItem6 = new System.Windows.Forms.ListViewItem(new string[] {
																													 "SOUTH WEST"}, 1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold));
			System.Windows.Forms.ListViewItem listViewItem7 = new System.Windows.Forms.ListViewItem(new string[] {
																													 "WEST"}, 1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold));
			System.Windows.Forms.ListViewItem listViewItem8 = new System.Windows.Forms.ListViewItem(new string[] {
																													 "NORTH WEST"}, 1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold));
			this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
			this.imgListIcons = new System.Windows.Forms.ImageList(this.components);
			this.panelCmdBtn = new System.Windows.Forms.Panel();
			this.panel1 = new System.Windows.Forms.Panel();
			this.panelOVLogo = new System.Windows.Forms.Panel();
			this.picOVLogo = new System.Windows.Forms.PictureBox();
			this.lblDummy = new System.Windows.Forms.Label();
			this.ctxtmnuLblCreator = new System.Windows.Forms.ContextMenu();
			this.mnuRotate45 = new System.Windows.Forms.MenuItem();
			this.mnuRotate90 = new System.Windows.Forms.MenuItem();
			this.mnuRotate180 = new System.Windows.Forms.MenuItem();
			this.ctxtmnuLabelSep1 = new System.Windows.Forms.MenuItem();
			this.mnuLockPosition = new System.Windows.Forms.MenuItem();
			this.mnuDelete = new System.Windows.Forms.MenuItem();
			this.ctxtmnuLabelSep2 = new System.Windows.Forms.MenuItem();
			this.mnuMonitor = new System.Windows.Forms.MenuItem();
			this.picLink = new System.Windows.Forms.PictureBox();
			this.btnLoadCamera = new ZButton.ZButton();
			this.toolTipText = new System.Windows.Forms.ToolTip(this.components);
			this.txtMapName = new System.Windows.Forms.TextBox();
			this.chkCameraDesc = new System.Windows.Forms.CheckBox();
			this.btnNewMap = new ZButton.ZButton();
			this.btnEditMap = new ZButton.ZButton();
			this.btnSaveMap = new ZButton.ZButton();
			this.chkShowSpot = new System.Windows.Forms.CheckBox();
			this.btnClearMap = new ZButton.ZButton();
			this.btnLoadMap = new ZButton.ZButton();
			this.btnLarge = new ZButton.ZButton();
			this.btnStop = new ZButton.ZButton();
			this.btnPlay = new ZButton.ZButton();
			this.lblMapLink = new System.Windows.Forms.Label();
			this.ctxtmnuMapTree = new System.Windows.Forms.ContextMenu();
			this.mnuRefresh = new System.Windows.Forms.MenuItem();
			this.ctxtmnuCameraTree = new System.Windows.Forms.ContextMenu();
			this.mnuLiveVideo = new System.Windows.Forms.MenuItem();
			this.mnuItmOpenDoor = new System.Windows.Forms.MenuItem();
			this.mnuItmOpenDoorSteady = new System.Windows.Forms.MenuItem();
			this.mnuItmResetDoor = new System.Windows.Forms.MenuItem();
			this.mnuItmCloseDoor = new System.Windows.Forms.MenuItem();
			this.mnuItmAssocCams = new System.Windows.Forms.MenuItem();
			this.picMap = new System.Windows.Forms.PictureBox();
			this.mnuMapLink = new System.Windows.Forms.ContextMenu();
			this.mnuLinkMap = new System.Windows.Forms.MenuItem();
			this.mnuEditLinkedMap = new System.Windows.Forms.MenuItem();
			this.mnuDeleteLink = new System.Windows.Forms.MenuItem();
			this.panelLeft = new System.Windows.Forms.Panel();
			this.panelTVw2_ToolBx = new System.Windows.Forms.Panel();
			this.panelTreeView2 = new System.Windows.Forms.Panel();
			this.treeViewMapList = new ztvSearchCtrl(); // ZTreeViewSearch
			this.panelMapCmdBtn = new System.Windows.Forms.Panel();
			this.lblMapList = new System.Windows.Forms.Label();
			this.splitterTreeVwToolBx = new System.Windows.Forms.Splitter();
			this.panelToolBox = new System.Windows.Forms.Panel();
			this.btnShowHideToolboxPanel = new System.Windows.Forms.Button();
			this.vcLiveVideo = new ViewControl();  // DrareRa
			this.panelVideoCmdBtn = new System.Windows.Forms.Panel();
			this.lbLiveVideo = new System.Windows.Forms.Label();
			this.lblToolBox = new System.Windows.Forms.Label();
			this.splitterTreeView = new System.Windows.Forms.Splitter();
			this.panelTreeView1 = new System.Windows.Forms.Panel();
			this.treeCamera = new ZTreeViewControl.ZTreeView();
			this.panelCameraCmdBtn = new System.Windows.Forms.Panel();
			this.labelSvrCamera = new System.Windows.Forms.Label();
			this.treeViewMapList1 = new ZTreeViewControl.ZTreeView();
			this.panelRight = new System.Windows.Forms.Panel();
			this.panelPicBox = new System.Windows.Forms.Panel();
			this.panelPicTopDetails = new System.Windows.Forms.Panel();
			this.panelFillDetails = new System.Windows.Forms.Panel();
			this.lblMapName = new System.Windows.Forms.Label();
			this.cmbCameras = new System.Windows.Forms.ComboBox();
			this.lblCameras = new System.Windows.Forms.Label();
			this.lstvwDirection = new System.Windows.Forms.ListView();
			this.panelRightDetails = new System.Windows.Forms.Panel();
			this.lblEditorMode = new System.Windows.Forms.Label();
			this.lblDirection = new System.Windows.Forms.Label();
			this.cmbDirection = new System.Windows.Forms.ComboBox();
			this.panelTop = new System.Windows.Forms.Panel();
			this.splitterTreeVwPic = new System.Windows.Forms.Splitter();
			this.mnuLblCreatorNoDir = new System.Windows.Forms.ContextMenu();
			this.mnuLockPosition2 = new System.Windows.Forms.MenuItem();
			this.mnuDelete2 = new System.Windows.Forms.MenuItem();
			this.ctxtmnuLblNoDirSep1 = new System.Windows.Forms.MenuItem();
			this.mnuMonitor2 = new System.Windows.Forms.MenuItem();
			this.mnuItemOpen_Door = new System.Windows.Forms.MenuItem();
			this.mnuItemOpen_Door_Steady = new System.Windows.Forms.MenuItem();
			this.mnuItemReset_Door = new System.Windows.Forms.MenuItem();
			this.mnuItemClose_Door = new System.Windows.Forms.MenuItem();
			this.mnuItemAssoc_Cams = new System.Windows.Forms.MenuItem();
			this.imgLstCamImages = new System.Windows.Forms.ImageList(this.components);
			this.ctxtmnuLblReader = new System.Windows.Forms.ContextMenu();
			this.mnuPlayLiveVideo = new System.Windows.Forms.MenuItem();
			this.mnuPlayLargeLiveVideo = new System.Windows.Forms.MenuItem();
			this.mnuListCameraMaps = new System.Windows.Forms.MenuItem();
			this.mnuAckAllAlert = new System.Windows.Forms.MenuItem();
			this.ctxtmnuServerTree = new System.Windows.Forms.ContextMenu();
			this.mnuItmOpenAllDoors = new System.Windows.Forms.MenuItem();
			this.mnuItmOpenAllDoorsSteady = new System.Windows.Forms.MenuItem();
			this.mnuItmCloseAllDoors = new System.Windows.Forms.MenuItem();
			this.mnuItmResetAllDoors = new System.Windows.Forms.MenuItem();
			this.mnuItmRefreshConn = new System.Windows.Forms.MenuItem();
			this.panelCmdBtn.SuspendLayout();
			this.panelOVLogo.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.picOVLogo)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.picLink)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.picMap)).BeginInit();
			this.panelLeft.SuspendLayout();
			this.panelTVw2_ToolBx.SuspendLayout();
			this.panelTreeView2.SuspendLayout();
			this.panelMapCmdBtn.SuspendLayout();
			this.panelToolBox.SuspendLayout();
			this.panelVideoCmdBtn.SuspendLayout();
			this.panelTreeView1.SuspendLayout();
			this.panelCameraCmdBtn.SuspendLayout();
			this.panelRight.SuspendLayout();
			this.panelPicBox.SuspendLayout();
			this.panelPicTopDetails.SuspendLayout();
			this.panelFillDetails.SuspendLayout();
			this.panelRightDetails.SuspendLayout();
			this.panelTop.SuspendLayout();
			this.SuspendLayout();
			// 
			// openFileDialog1
			// 
			this.openFileDialog1.Title = "Select a Picture  to Assign Cameras";
			// 
			// imgListIcons
			// 
			this.imgListIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListIcons.ImageStream")));
			this.imgListIcons.TransparentColor = System.Drawing.Color.Transparent;
			this.imgListIcons.Images.SetKeyName(0, "");
			this.imgListIcons.Images.SetKeyName(1, "");
			this.imgListIcons.Images.SetKeyName(2, "");
			this.imgListIcons.Images.SetKeyName(3, "door-locked.jpg");
			this.imgListIcons.Images.SetKeyName(4, "Ax_16.ico");
			this.imgListIcons.Images.SetKeyName(5, "NVR_Icons.ico");
			this.imgListIcons.Images.SetKeyName(6, "Mivibex_32X32.ico");
			// 
			// panelCmdBtn
			// 
			this.panelCmdBtn.BackColor = System.Drawing.SystemColors.Control;
			this.panelCmdBtn.Controls.Add(this.panel1);
			this.panelCmdBtn.Controls.Add(this.panelOVLogo);
			this.panelCmdBtn.Controls.Add(this.lblDummy);
			this.panelCmdBtn.Controls.Add(this.picLink);
			this.panelCmdBtn.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelCmdBtn.Location = new System.Drawing.Point(0, 472);
			this.panelCmdBtn.Name = "panelCmdBtn";
			this.panelCmdBtn.Size = new System.Drawing.Size(848, 32);
			this.panelCmdBtn.TabIndex = 7;
			this.panelCmdBtn.Visible = false;
			// 
			// panel1
			// 
			this.panel1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panel1.BackgroundImage")));
			this.panel1.Location = new System.Drawing.Point(216, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(40, 24);
			this.panel1.TabIndex = 48;
			this.panel1.Visible = false;
			// 
			// panelOVLogo
			// 
			this.panelOVLogo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.panelOVLogo.Controls.Add(this.picOVLogo);
			this.panelOVLogo.Location = new System.Drawing.Point(0, 0);
			this.panelOVLogo.Name = "panelOVLogo";
			this.panelOVLogo.Size = new System.Drawing.Size(144, 32);
			this.panelOVLogo.TabIndex = 47;
			this.panelOVLogo.Visible = false;
			// 
			// picOVLogo
			// 
			this.picOVLogo.BackColor = System.Drawing.SystemColors.Control;
			this.picOVLogo.Image = ((System.Drawing.Image)(resources.GetObject("picOVLogo.Image")));
			this.picOVLogo.Location = new System.Drawing.Point(4, 6);
			this.picOVLogo.Name = "picOVLogo";
			this.picOVLogo.Size = new System.Drawing.Size(LiveVideoDESIGNY, 24);
			this.picOVLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.picOVLogo.TabIndex = 0;
			this.picOVLogo.TabStop = false;
			// 
			// lblDummy
			// 
			this.lblDummy.AccessibleName = "Dummy Label";
			this.lblDummy.BackColor = System.Drawing.Color.Transparent;
			this.lblDummy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.lblDummy.ContextMenu = this.ctxtmnuLblCreator;
			this.lblDummy.Cursor = System.Windows.Forms.Cursors.Cross;
			this.lblDummy.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold);
			this.lblDummy.Image = ((System.Drawing.Image)(resources.GetObject("lblDummy.Image")));
			this.lblDummy.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
			this.lblDummy.Location = new System.Drawing.Point(595, 8);
			this.lblDummy.Name = "lblDummy";
			this.lblDummy.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.lblDummy.Size = new System.Drawing.Size(64, 32);
			this.lblDummy.TabIndex = 7;
			this.lblDummy.Text = "Dummy";
			this.lblDummy.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.lblDummy.Visible = false;
			// 
			// ctxtmnuLblCreator
			// 
			this.ctxtmnuLblCreator.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							  this.mnuRotate45,
																							  this.mnuRotate90,
																							  this.mnuRotate180,
																							  this.ctxtmnuLabelSep1,
																							  this.mnuLockPosition,
																							  this.mnuDelete,
																							  this.ctxtmnuLabelSep2,
																							  this.mnuMonitor});
			this.ctxtmnuLblCreator.Popup += new System.EventHandler(this.ctxtmnuLabel_Popup);
			// 
			// mnuRotate45
			// 
			this.mnuRotate45.Index = 0;
			this.mnuRotate45.Text = "Rotate 45 (CW)";
			this.mnuRotate45.Click += new System.EventHandler(this.mnuRotate45_Click);
			// 
			// mnuRotate90
			// 
			this.mnuRotate90.Index = 1;
			this.mnuRotate90.Text = "Rotate 90 (CW)";
			this.mnuRotate90.Click += new System.EventHandler(this.mnuRotate90_Click);
			// 
			// mnuRotate180
			// 
			this.mnuRotate180.Index = 2;
			this.mnuRotate180.Text = "Rotate 180 (CW)";
			this.mnuRotate180.Click += new System.EventHandler(this.mnuRotate180_Click);
			// 
			// ctxtmnuLabelSep1
			// 
			this.ctxtmnuLabelSep1.Index = 3;
			this.ctxtmnuLabelSep1.Text = "-";
			// 
			// mnuLockPosition
			// 
			this.mnuLockPosition.Index = 4;
			this.mnuLockPosition.Text = "Lock Position";
			this.mnuLockPosition.Click += new System.EventHandler(this.mnuLockPosition_Click);
			// 
			// mnuDelete
			// 
			this.mnuDelete.Index = 5;
			this.mnuDelete.Text = "Delete";
			this.mnuDelete.Click += new System.EventHandler(this.mnuDelete_Click);
			// 
			// ctxtmnuLabelSep2
			// 
			this.ctxtmnuLabelSep2.Index = 6;
			this.ctxtmnuLabelSep2.Text = "-";
			// 
			// mnuMonitor
			// 
			this.mnuMonitor.Index = 7;
			this.mnuMonitor.Text = "Monitor this Camera";
			this.mnuMonitor.Click += new System.EventHandler(this.mnuMonitor_Click);
			// 
			// picLink
			// 
			this.picLink.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
			this.picLink.BackColor = System.Drawing.Color.Transparent;
			this.picLink.Image = ((System.Drawing.Image)(resources.GetObject("picLink.Image")));
			this.picLink.Location = new System.Drawing.Point(668, 0);
			this.picLink.Name = "picLink";
			this.picLink.Size = new System.Drawing.Size(30, 30);
			this.picLink.TabIndex = 1;
			this.picLink.TabStop = false;
			this.picLink.Visible = false;
			this.picLink.MouseDown += new System.Windows.Forms.MouseEventHandler(this.picLink_MouseDown);
			this.picLink.MouseMove += new System.Windows.Forms.MouseEventHandler(this.picLink_MouseMove);
			// 
			// btnLoadCamera
			// 
			this.btnLoadCamera.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnLoadCamera.BackColor = System.Drawing.Color.Transparent;
			this.btnLoadCamera.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
			this.btnLoadCamera.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnLoadCamera.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((System.Byte)(229)), ((System.Byte)(219)), ((System.Byte)(196)));
			this.btnLoadCamera.BorderGradientTopColor = System.Drawing.Color.Gray;
			this.btnLoadCamera.ButtonHoverColor = System.Drawing.Color.Lime;
			this.btnLoadCamera.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
			this.btnLoadCamera.Font = new System.Drawing.Font("Arial", 9F);
			this.btnLoadCamera.ForeColor = System.Drawing.Color.White;
			this.btnLoadCamera.Location = new System.Drawing.Point(48, 0);
			this.btnLoadCamera.Name = "btnLoadCamera";
			this.btnLoadCamera.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
			this.btnLoadCamera.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
			this.btnLoadCamera.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.btnLoadCamera.ShadowLength = 3;
			this.btnLoadCamera.Size = new System.Drawing.Size(96, 24);
			this.btnLoadCamera.TabIndex = 1;
			this.btnLoadCamera.Text = "Load Devices";
			this.toolTipText.SetToolTip(this.btnLoadCamera, "Load Devices");
			this.btnLoadCamera.UseVisualStyleBackColor = false;
			this.btnLoadCamera.Click += new System.EventHandler(this.btnLoadCamera_Click);
			// 
			// txtMapName
			// 
			this.txtMapName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.txtMapName.Font = new System.Drawing.Font("Arial", 9F);
			this.txtMapName.Location = new System.Drawing.Point(96, 8);
			this.txtMapName.Name = "txtMapName";
			this.txtMapName.Size = new System.Drawing.Size(227, 21);
			this.txtMapName.TabIndex = 1;
			this.toolTipText.SetToolTip(this.txtMapName, "Map Name");
			this.txtMapName.Leave += new System.EventHandler(this.txtMapName_Leave);
			// 
			// chkCameraDesc
			// 
			this.chkCameraDesc.BackColor = System.Drawing.Color.Transparent;
			this.chkCameraDesc.Font = new System.Drawing.Font("Arial", 9F);
			this.chkCameraDesc.ForeColor = System.Drawing.Color.Black;
			this.chkCameraDesc.Location = new System.Drawing.Point(24, 40);
			this.chkCameraDesc.Name = "chkCameraDesc";
			this.chkCameraDesc.Size = new System.Drawing.Size(24, 16);
			this.chkCameraDesc.TabIndex = 16;
			this.chkCameraDesc.Text = "Display Camera Desc";
			this.toolTipText.SetToolTip(this.chkCameraDesc, "Display Camera Description");
			this.chkCameraDesc.UseVisualStyleBackColor = false;
			this.chkCameraDesc.Visible = false;
			// 
			// btnNewMap
			// 
			this.btnNewMap.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnNewMap.BackColor = System.Drawing.Color.Transparent;
			this.btnNewMap.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
			this.btnNewMap.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnNewMap.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((System.Byte)(229)), ((System.Byte)(219)), ((System.Byte)(196)));
			this.btnNewMap.BorderGradientTopColor = System.Drawing.Color.Silver;
			this.btnNewMap.ButtonHoverColor = System.Drawing.Color.Lime;
			this.btnNewMap.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
			this.btnNewMap.Font = new System.Drawing.Font("Arial", 9F);
			this.btnNewMap.ForeColor = System.Drawing.Color.White;
			this.btnNewMap.Location = new System.Drawing.Point(ALERT_EAST, 1);
			this.btnNewMap.Name = "btnNewMap";
			this.btnNewMap.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
			this.btnNewMap.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
			this.btnNewMap.ShadowLength = 3;
			this.btnNewMap.Size = new System.Drawing.Size(53, 22);
			this.btnNewMap.TabIndex = 5;
			this.btnNewMap.Text = "New..";
			this.toolTipText.SetToolTip(this.btnNewMap, "New Map");
			this.btnNewMap.UseVisualStyleBackColor = false;
			this.btnNewMap.Click += new System.EventHandler(this.btnNewMap_Click);
			// 
			// btnEditMap
			// 
			this.btnEditMap.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnEditMap.BackColor = System.Drawing.Color.Transparent;
			this.btnEditMap.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
			this.btnEditMap.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnEditMap.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((System.Byte)(229)), ((System.Byte)(219)), ((System.Byte)(196)));
			this.btnEditMap.BorderGradientTopColor = System.Drawing.Color.Silver;
			this.btnEditMap.ButtonHoverColor = System.Drawing.Color.Lime;
			this.btnEditMap.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
			this.btnEditMap.Font = new System.Drawing.Font("Arial", 9F);
			this.btnEditMap.ForeColor = System.Drawing.Color.White;
			this.btnEditMap.Location = new System.Drawing.Point(75, 1);
			this.btnEditMap.Name = "btnEditMap";
			this.btnEditMap.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
			this.btnEditMap.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
			this.btnEditMap.ShadowLength = 3;
			this.btnEditMap.Size = new System.Drawing.Size(48, 22);
			this.btnEditMap.TabIndex = 6;
			this.btnEditMap.Text = "Edit..";
			this.toolTipText.SetToolTip(this.btnEditMap, "Edit Map");
			this.btnEditMap.UseVisualStyleBackColor = false;
			this.btnEditMap.Click += new System.EventHandler(this.btnEditMap_Click);
			// 
			// btnSaveMap
			// 
			this.btnSaveMap.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnSaveMap.BackColor = System.Drawing.Color.Transparent;
			this.btnSaveMap.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
			this.btnSaveMap.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnSaveMap.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((System.Byte)(229)), ((System.Byte)(219)), ((System.Byte)(196)));
			this.btnSaveMap.BorderGradientTopColor = System.Drawing.Color.Silver;
			this.btnSaveMap.ButtonHoverColor = System.Drawing.Color.Lime;
			this.btnSaveMap.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
			this.btnSaveMap.Font = new System.Drawing.Font("Arial", 9F);
			this.btnSaveMap.ForeColor = System.Drawing.Color.White;
			this.btnSaveMap.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnSaveMap.Location = new System.Drawing.Point(139, 1);
			this.btnSaveMap.Name = "btnSaveMap";
			this.btnSaveMap.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
			this.btnSaveMap.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
			this.btnSaveMap.ShadowLength = 3;
			this.btnSaveMap.Size = new System.Drawing.Size(48, 22);
			this.btnSaveMap.TabIndex = 7;
			this.btnSaveMap.Text = "Save";
			this.toolTipText.SetToolTip(this.btnSaveMap, "Save Map");
			this.btnSaveMap.UseVisualStyleBackColor = false;
			this.btnSaveMap.Click += new System.EventHandler(this.btnSaveMap_Click);
			// 
			// chkShowSpot
			// 
			this.chkShowSpot.BackColor = System.Drawing.Color.Transparent;
			this.chkShowSpot.Checked = true;
			this.chkShowSpot.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkShowSpot.Font = new System.Drawing.Font("Arial", 9F);
			this.chkShowSpot.ForeColor = System.Drawing.Color.Black;
			this.chkShowSpot.Location = new System.Drawing.Point(136, 8);
			this.chkShowSpot.Name = "chkShowSpot";
			this.chkShowSpot.Size = new System.Drawing.Size(112, 24);
			this.chkShowSpot.TabIndex = 20;
			this.chkShowSpot.Text = "Video on Hover";
			this.toolTipText.SetToolTip(this.chkShowSpot, "Show Video on Hover in Monitoring Mode");
			this.chkShowSpot.UseVisualStyleBackColor = false;
			this.chkShowSpot.Visible = false;
			this.chkShowSpot.CheckedChanged += new System.EventHandler(this.chkShowSpot_CheckedChanged);
			// 
			// btnClearMap
			// 
			this.btnClearMap.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnClearMap.BackColor = System.Drawing.Color.Transparent;
			this.btnClearMap.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
			this.btnClearMap.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnClearMap.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((System.Byte)(229)), ((System.Byte)(219)), ((System.Byte)(196)));
			this.btnClearMap.BorderGradientTopColor = System.Drawing.Color.Gray;
			this.btnClearMap.ButtonHoverColor = System.Drawing.Color.Lime;
			this.btnClearMap.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
			this.btnClearMap.Font = new System.Drawing.Font("Arial", 9F);
			this.btnClearMap.ForeColor = System.Drawing.Color.White;
			this.btnClearMap.Location = new System.Drawing.Point(107, 1);
			this.btnClearMap.Name = "btnClearMap";
			this.btnClearMap.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
			this.btnClearMap.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
			this.btnClearMap.ShadowLength = 3;
			this.btnClearMap.Size = new System.Drawing.Size(72, 22);
			this.btnClearMap.TabIndex = 9;
			this.btnClearMap.Text = "Clear Map";
			this.toolTipText.SetToolTip(this.btnClearMap, "Clear Map");
			this.btnClearMap.UseVisualStyleBackColor = false;
			this.btnClearMap.Click += new System.EventHandler(this.btnClearMap_Click);
			// 
			// btnLoadMap
			// 
			this.btnLoadMap.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnLoadMap.BackColor = System.Drawing.Color.Transparent;
			this.btnLoadMap.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
			this.btnLoadMap.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnLoadMap.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((System.Byte)(229)), ((System.Byte)(219)), ((System.Byte)(196)));
			this.btnLoadMap.BorderGradientTopColor = System.Drawing.Color.Gray;
			this.btnLoadMap.ButtonHoverColor = System.Drawing.Color.Lime;
			this.btnLoadMap.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
			this.btnLoadMap.Enabled = false;
			this.btnLoadMap.Font = new System.Drawing.Font("Arial", 9F);
			this.btnLoadMap.ForeColor = System.Drawing.Color.White;
			this.btnLoadMap.Location = new System.Drawing.Point(19, 1);
			this.btnLoadMap.Name = "btnLoadMap";
			this.btnLoadMap.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
			this.btnLoadMap.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
			this.btnLoadMap.ShadowLength = 3;
			this.btnLoadMap.Size = new System.Drawing.Size(72, 22);
			this.btnLoadMap.TabIndex = 8;
			this.btnLoadMap.Text = "Load Map";
			this.toolTipText.SetToolTip(this.btnLoadMap, "Load Map");
			this.btnLoadMap.UseVisualStyleBackColor = false;
			this.btnLoadMap.Click += new System.EventHandler(this.btnLoadMap_Click);
			// 
			// btnLarge
			// 
			this.btnLarge.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnLarge.BackColor = System.Drawing.SystemColors.Control;
			this.btnLarge.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
			this.btnLarge.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnLarge.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((System.Byte)(229)), ((System.Byte)(219)), ((System.Byte)(196)));
			this.btnLarge.BorderGradientTopColor = System.Drawing.Color.Gray;
			this.btnLarge.ButtonHoverColor = System.Drawing.Color.Lime;
			this.btnLarge.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
			this.btnLarge.Enabled = false;
			this.btnLarge.Font = new System.Drawing.Font("Arial", 9F);
			this.btnLarge.ForeColor = System.Drawing.Color.White;
			this.btnLarge.Location = new System.Drawing.Point(120, 0);
			this.btnLarge.Name = "btnLarge";
			this.btnLarge.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
			this.btnLarge.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
			this.btnLarge.ShadowLength = 3;
			this.btnLarge.Size = new System.Drawing.Size(48, 22);
			this.btnLarge.TabIndex = 6;
			this.btnLarge.Text = "Large";
			this.toolTipText.SetToolTip(this.btnLarge, "Open in Large Window");
			this.btnLarge.UseVisualStyleBackColor = false;
			this.btnLarge.Click += new System.EventHandler(this.btnLarge_Click);
			// 
			// btnStop
			// 
			this.btnStop.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnStop.BackColor = System.Drawing.Color.Transparent;
			this.btnStop.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
			this.btnStop.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnStop.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((System.Byte)(229)), ((System.Byte)(219)), ((System.Byte)(196)));
			this.btnStop.BorderGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnStop.ButtonHoverColor = System.Drawing.Color.Lime;
			this.btnStop.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
			this.btnStop.Font = new System.Drawing.Font("Arial", 9F);
			this.btnStop.ForeColor = System.Drawing.Color.White;
			this.btnStop.Location = new System.Drawing.Point(72, 0);
			this.btnStop.Name = "btnStop";
			this.btnStop.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
			this.btnStop.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
			this.btnStop.ShadowLength = 3;
			this.btnStop.Size = new System.Drawing.Size(40, 22);
			this.btnStop.TabIndex = 2;
			this.btnStop.Text = "Stop";
			this.toolTipText.SetToolTip(this.btnStop, "Stop Live Video");
			this.btnStop.UseVisualStyleBackColor = false;
			this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
			// 
			// btnPlay
			// 
			this.btnPlay.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.btnPlay.BackColor = System.Drawing.Color.Transparent;
			this.btnPlay.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
			this.btnPlay.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnPlay.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.btnPlay.BorderGradientTopColor = System.Drawing.Color.Silver;
			this.btnPlay.ButtonHoverColor = System.Drawing.Color.Lime;
			this.btnPlay.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
			this.btnPlay.Font = new System.Drawing.Font("Arial", 9F);
			this.btnPlay.ForeColor = System.Drawing.Color.White;
			this.btnPlay.Location = new System.Drawing.Point(24, 0);
			this.btnPlay.Name = "btnPlay";
			this.btnPlay.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
			this.btnPlay.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
			this.btnPlay.ShadowLength = 3;
			this.btnPlay.Size = new System.Drawing.Size(40, 22);
			this.btnPlay.TabIndex = 1;
			this.btnPlay.Text = "Play";
			this.toolTipText.SetToolTip(this.btnPlay, "Play Live Video");
			this.btnPlay.UseVisualStyleBackColor = false;
			this.btnPlay.Click += new System.EventHandler(this.btnPlay_Click);
			// 
			// lblMapLink
			// 
			this.lblMapLink.BackColor = System.Drawing.Color.Transparent;
			this.lblMapLink.Dock = System.Windows.Forms.DockStyle.Top;
			this.lblMapLink.Font = new System.Drawing.Font("Arial", 9F);
			this.lblMapLink.Image = ((System.Drawing.Image)(resources.GetObject("lblMapLink.Image")));
			this.lblMapLink.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.lblMapLink.Location = new System.Drawing.Point(0, 16);
			this.lblMapLink.Name = "lblMapLink";
			this.lblMapLink.Size = new System.Drawing.Size(PanelVideoDESIGNX, 24);
			this.lblMapLink.TabIndex = 8;
			this.lblMapLink.Text = "                MapLink";
			this.lblMapLink.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.toolTipText.SetToolTip(this.lblMapLink, "Create Map Link ");
			this.lblMapLink.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lblMapLink_MouseDown);
			this.lblMapLink.MouseMove += new System.Windows.Forms.MouseEventHandler(this.lblMapLink_MouseMove);
			this.lblMapLink.Leave += new System.EventHandler(this.lblMapLink_Leave);
			// 
			// ctxtmnuMapTree
			// 
			this.ctxtmnuMapTree.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						   this.mnuRefresh});
			// 
			// mnuRefresh
			// 
			this.mnuRefresh.Index = 0;
			this.mnuRefresh.Text = "Refresh";
			this.mnuRefresh.Click += new System.EventHandler(this.mnuRefresh_Click);
			// 
			// ctxtmnuCameraTree
			// 
			this.ctxtmnuCameraTree.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							  this.mnuLiveVideo,
																							  this.mnuItmOpenDoor,
																							  this.mnuItmOpenDoorSteady,
																							  this.mnuItmResetDoor,
																							  this.mnuItmCloseDoor,
																							  this.mnuItmAssocCams});
			// 
			// mnuLiveVideo
			// 
			this.mnuLiveVideo.Index = 0;
			this.mnuLiveVideo.Text = "Play Live Video";
			this.mnuLiveVideo.Click += new System.EventHandler(this.mnuLiveVideo_Click);
			// 
			// mnuItmOpenDoor
			// 
			this.mnuItmOpenDoor.Index = 1;
			this.mnuItmOpenDoor.Text = "Open Door";
			this.mnuItmOpenDoor.Click += new System.EventHandler(this.mnuItmOpenDoor_Click);
			// 
			// mnuItmOpenDoorSteady
			// 
			this.mnuItmOpenDoorSteady.Index = 2;
			this.mnuItmOpenDoorSteady.Text = "Open Door Steady";
			this.mnuItmOpenDoorSteady.Click += new System.EventHandler(this.mnuItmOpenDoorSteady_Click);
			// 
			// mnuItmResetDoor
			// 
			this.mnuItmResetDoor.Index = 3;
			this.mnuItmResetDoor.Text = "Close Door";
			this.mnuItmResetDoor.Click += new System.EventHandler(this.mnuItmResetDoor_Click);
			// 
			// mnuItmCloseDoor
			// 
			this.mnuItmCloseDoor.Index = 4;
			this.mnuItmCloseDoor.Text = "Lockdown Door";
			this.mnuItmCloseDoor.Click += new System.EventHandler(this.mnuItmCloseDoor_Click);
			// 
			// mnuItmAssocCams
			// 
			this.mnuItmAssocCams.Index = 5;
			this.mnuItmAssocCams.Text = "Associate Cameras";
			this.mnuItmAssocCams.Click += new System.EventHandler(this.mnuItmAssocCams_Click);
			// 
			// picMap
			// 
			this.picMap.AllowDrop = true;
			this.picMap.BackColor = System.Drawing.Color.White;
			this.picMap.Location = new System.Drawing.Point(8, 8);
			this.picMap.Name = "picMap";
			this.picMap.Size = new System.Drawing.Size(700, 500);
			this.picMap.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.picMap.TabIndex = 1;
			this.picMap.TabStop = false;
			this.picMap.Click += new System.EventHandler(this.picMap_Click);
			this.picMap.GotFocus += new System.EventHandler(this.picMap_GotFocus);
			this.picMap.DragDrop += new System.Windows.Forms.DragEventHandler(this.picMap_DragDrop);
			this.picMap.DragEnter += new System.Windows.Forms.DragEventHandler(this.picMap_DragEnter);
			// 
			// mnuMapLink
			// 
			this.mnuMapLink.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					   this.mnuLinkMap,
																					   this.mnuEditLinkedMap,
																					   this.mnuDeleteLink});
			// 
			// mnuLinkMap
			// 
			this.mnuLinkMap.Index = 0;
			this.mnuLinkMap.Text = "Link Map";
			this.mnuLinkMap.Click += new System.EventHandler(this.mnuLinkMap_Click);
			// 
			// mnuEditLinkedMap
			// 
			this.mnuEditLinkedMap.Index = 1;
			this.mnuEditLinkedMap.Text = "Edit Linked Map";
			this.mnuEditLinkedMap.Click += new System.EventHandler(this.mnuEditLinkedMap_Click);
			// 
			// mnuDeleteLink
			// 
			this.mnuDeleteLink.Index = 2;
			this.mnuDeleteLink.Text = "Delete Link";
			this.mnuDeleteLink.Click += new System.EventHandler(this.mnuDeleteLink_Click);
			// 
			// panelLeft
			// 
			this.panelLeft.BackColor = System.Drawing.SystemColors.Control;
			this.panelLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.panelLeft.Controls.Add(this.panelTVw2_ToolBx);
			this.panelLeft.Controls.Add(this.splitterTreeView);
			this.panelLeft.Controls.Add(this.panelTreeView1);
			this.panelLeft.Dock = System.Windows.Forms.DockStyle.Left;
			this.panelLeft.ForeColor = System.Drawing.Color.Black;
			this.panelLeft.Location = new System.Drawing.Point(0, 0);
			this.panelLeft.Name = "panelLeft";
			this.panelLeft.Size = new System.Drawing.Size(200, 472);
			this.panelLeft.TabIndex = 3;
			// 
			// panelTVw2_ToolBx
			// 
			this.panelTVw2_ToolBx.BackColor = System.Drawing.Color.Transparent;
			this.panelTVw2_ToolBx.Controls.Add(this.panelTreeView2);
			this.panelTVw2_ToolBx.Controls.Add(this.splitterTreeVwToolBx);
			this.panelTVw2_ToolBx.Controls.Add(this.panelToolBox);
			this.panelTVw2_ToolBx.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelTVw2_ToolBx.Location = new System.Drawing.Point(0, 196);
			this.panelTVw2_ToolBx.Name = "panelTVw2_ToolBx";
			this.panelTVw2_ToolBx.Size = new System.Drawing.Size(PanelVideoDESIGNX, 274);
			this.panelTVw2_ToolBx.TabIndex = ALERT_SOUTHEAST;
			// 
			// panelTreeView2
			// 
			this.panelTreeView2.BackColor = System.Drawing.Color.Transparent;
			this.panelTreeView2.Controls.Add(this.treeViewMapList);
			this.panelTreeView2.Controls.Add(this.panelMapCmdBtn);
			this.panelTreeView2.Controls.Add(this.lblMapList);
			this.panelTreeView2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelTreeView2.ForeColor = System.Drawing.Color.Black;
			this.panelTreeView2.Location = new System.Drawing.Point(0, 0);
			this.panelTreeView2.Name = "panelTreeView2";
			this.panelTreeView2.Size = new System.Drawing.Size(PanelVideoDESIGNX, 46);
			this.panelTreeView2.TabIndex = 9;
			// 
			// treeViewMapList
			// 
			this.treeViewMapList.AllowDrop = true;
			this.treeViewMapList.ContextMenu = this.ctxtmnuCameraTree;
			this.treeViewMapList.Dock = System.Windows.Forms.DockStyle.Fill;
			this.treeViewMapList.Font = new System.Drawing.Font("Arial", 9F);
			this.treeViewMapList.ForeColor = System.Drawing.SystemColors.WindowText;
			this.treeViewMapList.Location = new System.Drawing.Point(0, 16);
			this.treeViewMapList.Name = "treeViewMapList";
			this.treeViewMapList.SearchPanelVisible = false;
			this.treeViewMapList.Size = new System.Drawing.Size(PanelVideoDESIGNX, 6);
			this.treeViewMapList.TabIndex = 7;
			this.treeViewMapList.ToolTipVisible = true;
			this.treeViewMapList.TreeView_AllowDrop = true;
			this.treeViewMapList.TreeView_CURSOR_FILE = "";
			this.treeViewMapList.TreeView_SearchResultFont = new Font("Arial", 8.25F, System.Drawing.FontStyle.Bold);
			this.treeViewMapList.TreeView_SearchResultForeColor = Color.Red;
			this.treeViewMapList.TreeView_SelectedNode = null;
			this.treeViewMapList.TreeView_MouseDown += new ZTreeViewSearch.ztvSearchCtrl.TreeView_MouseDownEventHandler(this.treeViewMapList_TreeView_MouseDown);
			this.treeViewMapList.TreeView_DragDrop += new ZTreeViewSearch.ztvSearchCtrl.TreeView_DragDropEventHandler(this.treeViewMapList_TreeView_DragDrop);
			this.treeViewMapList.TreeView_ItemDragged += new ZTreeViewSearch.ztvSearchCtrl.TreeView_ItemDraggedEventHandler(this.treeViewMapList_TreeView_ItemDragged);
			this.treeViewMapList.TreeView_Clicked += new ZTreeViewSearch.ztvSearchCtrl.TreeView_ClickedEventHandler(this.treeViewMapList_Click);
			this.treeViewMapList.TreeView_AfterSelect += new ZTreeViewSearch.ztvSearchCtrl.TreeView_AfterSelectEventHandler(this.treeViewMapList_AfterSelect);
			// 
			// panelMapCmdBtn
			// 
			this.panelMapCmdBtn.BackColor = System.Drawing.Color.Transparent;
			this.panelMapCmdBtn.Controls.Add(this.btnNewMap);
			this.panelMapCmdBtn.Controls.Add(this.btnEditMap);
			this.panelMapCmdBtn.Controls.Add(this.btnSaveMap);
			this.panelMapCmdBtn.Controls.Add(this.btnClearMap);
			this.panelMapCmdBtn.Controls.Add(this.btnLoadMap);
			this.panelMapCmdBtn.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelMapCmdBtn.ForeColor = System.Drawing.Color.Black;
			this.panelMapCmdBtn.Location = new System.Drawing.Point(0, 22);
			this.panelMapCmdBtn.Name = "panelMapCmdBtn";
			this.panelMapCmdBtn.Size = new System.Drawing.Size(PanelVideoDESIGNX, 24);
			this.panelMapCmdBtn.TabIndex = 5;
			// 
			// lblMapList
			// 
			this.lblMapList.BackColor = System.Drawing.Color.Transparent;
			this.lblMapList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.lblMapList.Dock = System.Windows.Forms.DockStyle.Top;
			this.lblMapList.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold);
			this.lblMapList.ForeColor = System.Drawing.Color.Black;
			this.lblMapList.Location = new System.Drawing.Point(0, 0);
			this.lblMapList.Name = "lblMapList";
			this.lblMapList.Size = new System.Drawing.Size(PanelVideoDESIGNX, 16);
			this.lblMapList.TabIndex = 4;
			this.lblMapList.Text = "List of Maps";
			this.lblMapList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// splitterTreeVwToolBx
			// 
			this.splitterTreeVwToolBx.BackColor = System.Drawing.Color.LightGray;
			this.splitterTreeVwToolBx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.splitterTreeVwToolBx.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.splitterTreeVwToolBx.Location = new System.Drawing.Point(0, 46);
			this.splitterTreeVwToolBx.MinExtra = 100;
			this.splitterTreeVwToolBx.MinSize = 175;
			this.splitterTreeVwToolBx.Name = "splitterTreeVwToolBx";
			this.splitterTreeVwToolBx.Size = new System.Drawing.Size(PanelVideoDESIGNX, 4);
			this.splitterTreeVwToolBx.TabIndex = 9;
			this.splitterTreeVwToolBx.TabStop = false;
			this.splitterTreeVwToolBx.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitterTreeVwToolBx_SplitterMoved);
			// 
			// panelToolBox
			// 
			this.panelToolBox.BackColor = System.Drawing.Color.DarkGray;
			this.panelToolBox.Controls.Add(this.btnShowHideToolboxPanel);
			this.panelToolBox.Controls.Add(this.vcLiveVideo);
			this.panelToolBox.Controls.Add(this.panelVideoCmdBtn);
			this.panelToolBox.Controls.Add(this.lbLiveVideo);
			this.panelToolBox.Controls.Add(this.lblMapLink);
			this.panelToolBox.Controls.Add(this.lblToolBox);
			this.panelToolBox.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelToolBox.ForeColor = System.Drawing.Color.Black;
			this.panelToolBox.Location = new System.Drawing.Point(0, 50);
			this.panelToolBox.Name = "panelToolBox";
			this.panelToolBox.Size = new System.Drawing.Size(PanelVideoDESIGNX, PanelVideoDESIGNY);
			this.panelToolBox.TabIndex = ALERT_EAST;
			this.panelToolBox.Resize += new System.EventHandler(this.panelToolBox_Resize);
			// 
			// btnShowHideToolboxPanel
			// 
			this.btnShowHideToolboxPanel.Location = new System.Drawing.Point(LiveVideoDESIGNX, 40);
			this.btnShowHideToolboxPanel.Name = "btnShowHideToolboxPanel";
			this.btnShowHideToolboxPanel.Size = new System.Drawing.Size(ALERT_WEST, ALERT_WEST);
			this.btnShowHideToolboxPanel.TabIndex = ALERT_SOUTHEAST;
			this.btnShowHideToolboxPanel.Text = "X";
			this.btnShowHideToolboxPanel.Visible = false;
			this.btnShowHideToolboxPanel.Click += new System.EventHandler(this.btnShowHideToolboxPanel_Click);
			// 
			// vcLiveVideo
			// 
			this.vcLiveVideo.AllowDrop = true;
			this.vcLiveVideo.BackColor = System.Drawing.Color.DarkGray;
			this.vcLiveVideo.CamViewLayout = ViewControl.ViewLayout.SingleCam;
			this.vcLiveVideo.CLEARANCE = ((System.Int16)(3));
			this.vcLiveVideo.CurrSlotNo = -1;
			this.vcLiveVideo.ForeColor = System.Drawing.Color.White;
			this.vcLiveVideo.Location = new System.Drawing.Point(0, 56);
			this.vcLiveVideo.LogoImage = null;
			this.vcLiveVideo.Name = "vcLiveVideo";
			this.vcLiveVideo.ShowRemoteControl = false;
			this.vcLiveVideo.Size = new System.Drawing.Size(PanelVideoDESIGNX, 145);
			this.vcLiveVideo.TabIndex = 16;
			// 
			// panelVideoCmdBtn
			// 
			this.panelVideoCmdBtn.BackColor = System.Drawing.Color.Transparent;
			this.panelVideoCmdBtn.Controls.Add(this.btnLarge);
			this.panelVideoCmdBtn.Controls.Add(this.btnStop);
			this.panelVideoCmdBtn.Controls.Add(this.btnPlay);
			this.panelVideoCmdBtn.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelVideoCmdBtn.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F);
			this.panelVideoCmdBtn.Location = new System.Drawing.Point(0, 200);
			this.panelVideoCmdBtn.Name = "panelVideoCmdBtn";
			this.panelVideoCmdBtn.Size = new System.Drawing.Size(PanelVideoDESIGNX, 24);
			this.panelVideoCmdBtn.TabIndex = ALERT_WEST;
			// 
			// lbLiveVideo
			// 
			this.lbLiveVideo.BackColor = System.Drawing.Color.Transparent;
			this.lbLiveVideo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.lbLiveVideo.Dock = System.Windows.Forms.DockStyle.Top;
			this.lbLiveVideo.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold);
			this.lbLiveVideo.Location = new System.Drawing.Point(0, 40);
			this.lbLiveVideo.Name = "lbLiveVideo";
			this.lbLiveVideo.Size = new System.Drawing.Size(PanelVideoDESIGNX, 16);
			this.lbLiveVideo.TabIndex = ALERT_SOUTHWEST;
			this.lbLiveVideo.Text = LIVEVIDEO;
			this.lbLiveVideo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// lblToolBox
			// 
			this.lblToolBox.BackColor = System.Drawing.Color.Transparent;
			this.lblToolBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.lblToolBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.lblToolBox.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold);
			this.lblToolBox.Location = new System.Drawing.Point(0, 0);
			this.lblToolBox.Name = "lblToolBox";
			this.lblToolBox.Size = new System.Drawing.Size(PanelVideoDESIGNX, 16);
			this.lblToolBox.TabIndex = 7;
			this.lblToolBox.Text = "Toolbox";
			this.lblToolBox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// splitterTreeView
			// 
			this.splitterTreeView.BackColor = System.Drawing.Color.LightGray;
			this.splitterTreeView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.splitterTreeView.Dock = System.Windows.Forms.DockStyle.Top;
			this.splitterTreeView.Location = new System.Drawing.Point(0, 192);
			this.splitterTreeView.MinExtra = 250;
			this.splitterTreeView.MinSize = 100;
			this.splitterTreeView.Name = "splitterTreeView";
			this.splitterTreeView.Size = new System.Drawing.Size(PanelVideoDESIGNX, 4);
			this.splitterTreeView.TabIndex = ALERT_NORTHEAST;
			this.splitterTreeView.TabStop = false;
			this.splitterTreeView.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitterTreeView_SplitterMoved);
			// 
			// panelTreeView1
			// 
			this.panelTreeView1.BackColor = System.Drawing.Color.Transparent;
			this.panelTreeView1.Controls.Add(this.treeCamera);
			this.panelTreeView1.Controls.Add(this.panelCameraCmdBtn);
			this.panelTreeView1.Controls.Add(this.labelSvrCamera);
			this.panelTreeView1.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelTreeView1.ForeColor = System.Drawing.Color.Black;
			this.panelTreeView1.Location = new System.Drawing.Point(0, 0);
			this.panelTreeView1.Name = "panelTreeView1";
			this.panelTreeView1.Size = new System.Drawing.Size(PanelVideoDESIGNX, 192);
			this.panelTreeView1.TabIndex = 6;
			// 
			// treeCamera
			// 
			this.treeCamera.AllowDrop = true;
			this.treeCamera.CURSOR_FILE = "images\\camera.ico";
			this.treeCamera.Dock = System.Windows.Forms.DockStyle.Fill;
			this.treeCamera.Font = new System.Drawing.Font("Arial", 9F);
			this.treeCamera.HideSelection = false;
			this.treeCamera.HotTracking = true;
			this.treeCamera.ImageIndex = 0;
			this.treeCamera.ImageList = this.imgListIcons;
			this.treeCamera.Location = new System.Drawing.Point(0, 16);
			this.treeCamera.Name = "treeCamera";
			this.treeCamera.SelectedImageIndex = 0;
			this.treeCamera.Size = new System.Drawing.Size(PanelVideoDESIGNX, 152);
			this.treeCamera.TabIndex = 5;
			this.treeCamera.ToolTipVisible = true;
			this.treeCamera.TreeView_SearchResultFont = null;
			this.treeCamera.TreeView_SearchResultForeColor = System.Drawing.Color.Empty;
			this.treeCamera.DoubleClick += new System.EventHandler(this.treeCamera_DoubleClick);
			this.treeCamera.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeCamera_AfterSelect);
			this.treeCamera.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeCamera_MouseUp);
			this.treeCamera.MouseMove += new System.Windows.Forms.MouseEventHandler(this.treeCamera_MouseMove);
			this.treeCamera.MouseHover += new System.EventHandler(this.treeCamera_MouseHover);
			this.treeCamera.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.treeCamera_ItemDrag);
			this.treeCamera.Click += new System.EventHandler(this.treeCamera_Click);
			// 
			// panelCameraCmdBtn
			// 
			this.panelCameraCmdBtn.BackColor = System.Drawing.Color.Transparent;
			this.panelCameraCmdBtn.Controls.Add(this.btnLoadCamera);
			this.panelCameraCmdBtn.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelCameraCmdBtn.Location = new System.Drawing.Point(0, 168);
			this.panelCameraCmdBtn.Name = "panelCameraCmdBtn";
			this.panelCameraCmdBtn.Size = new System.Drawing.Size(PanelVideoDESIGNX, 24);
			this.panelCameraCmdBtn.TabIndex = 4;
			// 
			// labelSvrCamera
			// 
			this.labelSvrCamera.BackColor = System.Drawing.Color.Transparent;
			this.labelSvrCamera.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.labelSvrCamera.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelSvrCamera.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold);
			this.labelSvrCamera.Location = new System.Drawing.Point(0, 0);
			this.labelSvrCamera.Name = "labelSvrCamera";
			this.labelSvrCamera.Size = new System.Drawing.Size(PanelVideoDESIGNX, 16);
			this.labelSvrCamera.TabIndex = 3;
			this.labelSvrCamera.Text = "NVRs and Devices";
			this.labelSvrCamera.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// treeViewMapList1
			// 
			this.treeViewMapList1.CURSOR_FILE = null;
			this.treeViewMapList1.Font = new System.Drawing.Font("Arial", 9F);
			this.treeViewMapList1.HideSelection = false;
			this.treeViewMapList1.Location = new System.Drawing.Point(16, 160);
			this.treeViewMapList1.Name = "treeViewMapList1";
			this.treeViewMapList1.Size = new System.Drawing.Size(PanelVideoDESIGNX, 6);
			this.treeViewMapList1.TabIndex = 6;
			this.treeViewMapList1.ToolTipVisible = true;
			this.treeViewMapList1.TreeView_SearchResultFont = null;
			this.treeViewMapList1.TreeView_SearchResultForeColor = System.Drawing.Color.Empty;
			this.treeViewMapList1.Visible = false;
			this.treeViewMapList1.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewMapList_AfterSelect);
			this.treeViewMapList1.Click += new System.EventHandler(this.treeViewMapList_Click);
			// 
			// panelRight
			// 
			this.panelRight.BackColor = System.Drawing.SystemColors.Control;
			this.panelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.panelRight.Controls.Add(this.panelPicBox);
			this.panelRight.Controls.Add(this.panelPicTopDetails);
			this.panelRight.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelRight.ForeColor = System.Drawing.Color.Black;
			this.panelRight.Location = new System.Drawing.Point(203, 0);
			this.panelRight.Name = "panelRight";
			this.panelRight.Size = new System.Drawing.Size(645, 472);
			this.panelRight.TabIndex = 2;
			// 
			// panelPicBox
			// 
			this.panelPicBox.AutoScroll = true;
			this.panelPicBox.BackColor = System.Drawing.Color.DarkGray;
			this.panelPicBox.Controls.Add(this.picMap);
			this.panelPicBox.Controls.Add(this.treeViewMapList1);
			this.panelPicBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelPicBox.ForeColor = System.Drawing.Color.White;
			this.panelPicBox.Location = new System.Drawing.Point(0, 72);
			this.panelPicBox.Name = "panelPicBox";
			this.panelPicBox.Size = new System.Drawing.Size(643, 398);
			this.panelPicBox.TabIndex = 20;
			// 
			// panelPicTopDetails
			// 
			this.panelPicTopDetails.BackColor = System.Drawing.Color.Transparent;
			this.panelPicTopDetails.Controls.Add(this.panelFillDetails);
			this.panelPicTopDetails.Controls.Add(this.lstvwDirection);
			this.panelPicTopDetails.Controls.Add(this.panelRightDetails);
			this.panelPicTopDetails.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelPicTopDetails.ForeColor = System.Drawing.Color.White;
			this.panelPicTopDetails.Location = new System.Drawing.Point(0, 0);
			this.panelPicTopDetails.Name = "panelPicTopDetails";
			this.panelPicTopDetails.Size = new System.Drawing.Size(643, 72);
			this.panelPicTopDetails.TabIndex = 19;
			// 
			// panelFillDetails
			// 
			this.panelFillDetails.BackColor = System.Drawing.Color.Transparent;
			this.panelFillDetails.Controls.Add(this.lblMapName);
			this.panelFillDetails.Controls.Add(this.cmbCameras);
			this.panelFillDetails.Controls.Add(this.txtMapName);
			this.panelFillDetails.Controls.Add(this.lblCameras);
			this.panelFillDetails.Dock = System.Windows.Forms.DockStyle.Left;
			this.panelFillDetails.ForeColor = System.Drawing.Color.Black;
			this.panelFillDetails.Location = new System.Drawing.Point(0, 0);
			this.panelFillDetails.Name = "panelFillDetails";
			this.panelFillDetails.Size = new System.Drawing.Size(363, 72);
			this.panelFillDetails.TabIndex = 19;
			// 
			// lblMapName
			// 
			this.lblMapName.Font = new System.Drawing.Font("Arial", 9F);
			this.lblMapName.Location = new System.Drawing.Point(16, 8);
			this.lblMapName.Name = "lblMapName";
			this.lblMapName.Size = new System.Drawing.Size(72, 16);
			this.lblMapName.TabIndex = ALERT_SOUTH;
			this.lblMapName.Text = "Map Name :";
			// 
			// cmbCameras
			// 
			this.cmbCameras.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.cmbCameras.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbCameras.Font = new System.Drawing.Font("Arial", 9F);
			this.cmbCameras.Location = new System.Drawing.Point(96, 40);
			this.cmbCameras.Name = "cmbCameras";
			this.cmbCameras.Size = new System.Drawing.Size(227, 23);
			this.cmbCameras.TabIndex = 2;
			this.cmbCameras.SelectedIndexChanged += new System.EventHandler(this.cmbCameras_SelectedIndexChanged);
			this.cmbCameras.Click += new System.EventHandler(this.cmbCameras_Click);
			// 
			// lblCameras
			// 
			this.lblCameras.Font = new System.Drawing.Font("Arial", 9F);
			this.lblCameras.Location = new System.Drawing.Point(16, 40);
			this.lblCameras.Name = "lblCameras";
			this.lblCameras.Size = new System.Drawing.Size(64, ALERT_PTZ);
			this.lblCameras.TabIndex = ALERT_SOUTHWEST;
			this.lblCameras.Text = "Devices :";
			// 
			// lstvwDirection
			// 
			this.lstvwDirection.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold);
			this.lstvwDirection.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
																						   listViewItem1,
																						   listViewItem2,
																						   listViewItem3,
																						   listViewItem4,
																						   listViewItem5,
																						   listViewItem6,
																						   listViewItem7,
																						   listViewItem8});
			this.lstvwDirection.Location = new System.Drawing.Point(248, 72);
			this.lstvwDirection.Name = "lstvwDirection";
			this.lstvwDirection.Size = new System.Drawing.Size(104, 152);
			this.lstvwDirection.SmallImageList = this.imgListIcons;
			this.lstvwDirection.TabIndex = ALERT_NORTHEAST;
			this.lstvwDirection.UseCompatibleStateImageBehavior = false;
			this.lstvwDirection.View = System.Windows.Forms.View.List;
			this.lstvwDirection.Visible = false;
			// 
			// panelRightDetails
			// 
			this.panelRightDetails.BackColor = System.Drawing.Color.Transparent;
			this.panelRightDetails.Controls.Add(this.lblEditorMode);
			this.panelRightDetails.Controls.Add(this.chkShowSpot);
			this.panelRightDetails.Controls.Add(this.lblDirection);
			this.panelRightDetails.Controls.Add(this.chkCameraDesc);
			this.panelRightDetails.Controls.Add(this.cmbDirection);
			this.panelRightDetails.Font = new System.Drawing.Font("Arial", 8.25F);
			this.panelRightDetails.ForeColor = System.Drawing.Color.Black;
			this.panelRightDetails.Location = new System.Drawing.Point(360, 0);
			this.panelRightDetails.Name = "panelRightDetails";
			this.panelRightDetails.Size = new System.Drawing.Size(336, 72);
			this.panelRightDetails.TabIndex = 20;
			// 
			// lblEditorMode
			// 
			this.lblEditorMode.BackColor = System.Drawing.Color.Transparent;
			this.lblEditorMode.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold);
			this.lblEditorMode.ForeColor = System.Drawing.Color.Red;
			this.lblEditorMode.Location = new System.Drawing.Point(ALERT_WEST, ALERT_SOUTH);
			this.lblEditorMode.Name = "lblEditorMode";
			this.lblEditorMode.Size = new System.Drawing.Size(103, 16);
			this.lblEditorMode.TabIndex = 21;
			this.lblEditorMode.Text = "EDITOR MODE";
			// 
			// lblDirection
			// 
			this.lblDirection.BackColor = System.Drawing.Color.Transparent;
			this.lblDirection.Font = new System.Drawing.Font("Arial", 9F);
			this.lblDirection.ForeColor = System.Drawing.Color.Black;
			this.lblDirection.Location = new System.Drawing.Point(9, 43);
			this.lblDirection.Name = "lblDirection";
			this.lblDirection.Size = new System.Drawing.Size(64, 16);
			this.lblDirection.TabIndex = ALERT_PTZ;
			this.lblDirection.Text = "Direction :";
			// 
			// cmbDirection
			// 
			this.cmbDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbDirection.Font = new System.Drawing.Font("Arial", 9F);
			this.cmbDirection.ItemHeight = ALERT_WEST;
			this.cmbDirection.Items.AddRange(new object[] {
															  "NORTH",
															  "NORTH EAST",
															  "EAST",
															  "SOUTH EAST",
															  "SOUTH",
															  "SOUTH WEST",
															  "WEST",
															  "NORTH WEST"});
			this.cmbDirection.Location = new System.Drawing.Point(72, 40);
			this.cmbDirection.Name = "cmbDirection";
			this.cmbDirection.Size = new System.Drawing.Size(112, 23);
			this.cmbDirection.TabIndex = NOCAMERA;
			this.cmbDirection.SelectedIndexChanged += new System.EventHandler(this.cmbDirection_SelectedIndexChanged);
			// 
			// panelTop
			// 
			this.panelTop.BackColor = System.Drawing.Color.Transparent;
			this.panelTop.Controls.Add(this.panelRight);
			this.panelTop.Controls.Add(this.splitterTreeVwPic);
			this.panelTop.Controls.Add(this.panelLeft);
			this.panelTop.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelTop.ForeColor = System.Drawing.Color.Black;
			this.panelTop.Location = new System.Drawing.Point(0, 0);
			this.panelTop.Name = "panelTop";
			this.panelTop.Size = new System.Drawing.Size(848, 472);
			this.panelTop.TabIndex = 6;
			// 
			// splitterTreeVwPic
			// 
			this.splitterTreeVwPic.BackColor = System.Drawing.Color.LightGray;
			this.splitterTreeVwPic.Location = new System.Drawing.Point(200, 0);
			this.splitterTreeVwPic.MinSize = 175;
			this.splitterTreeVwPic.Name = "splitterTreeVwPic";
			this.splitterTreeVwPic.Size = new System.Drawing.Size(3, 472);
			this.splitterTreeVwPic.TabIndex = 19;
			this.splitterTreeVwPic.TabStop = false;
			this.splitterTreeVwPic.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitterTreeVwPic_SplitterMoved);
			// 
			// mnuLblCreatorNoDir
			// 
			this.mnuLblCreatorNoDir.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							   this.mnuLockPosition2,
																							   this.mnuDelete2,
																							   this.ctxtmnuLblNoDirSep1,
																							   this.mnuMonitor2,
																							   this.mnuItemOpen_Door,
																							   this.mnuItemOpen_Door_Steady,
																							   this.mnuItemReset_Door,
																							   this.mnuItemClose_Door,
																							   this.mnuItemAssoc_Cams});
			this.mnuLblCreatorNoDir.Popup += new System.EventHandler(this.ctxtmnuLblNoDir_Popup);
			// 
			// mnuLockPosition2
			// 
			this.mnuLockPosition2.Index = 0;
			this.mnuLockPosition2.Text = "Lock Position";
			this.mnuLockPosition2.Click += new System.EventHandler(this.mnuLockPosition2_Click);
			// 
			// mnuDelete2
			// 
			this.mnuDelete2.Index = 1;
			this.mnuDelete2.Text = "Delete";
			this.mnuDelete2.Click += new System.EventHandler(this.mnuDelete_Click);
			// 
			// ctxtmnuLblNoDirSep1
			// 
			this.ctxtmnuLblNoDirSep1.Index = 2;
			this.ctxtmnuLblNoDirSep1.Text = "-";
			// 
			// mnuMonitor2
			// 
			this.mnuMonitor2.Index = 3;
			this.mnuMonitor2.Text = "Monitor this camera";
			this.mnuMonitor2.Click += new System.EventHandler(this.mnuMonitor2_Click);
			// 
			// mnuItemOpen_Door
			// 
			this.mnuItemOpen_Door.Index = 4;
			this.mnuItemOpen_Door.Text = "Open Door";
			this.mnuItemOpen_Door.Click += new System.EventHandler(this.mnuItmOpenDoor_Click);
			// 
			// mnuItemOpen_Door_Steady
			// 
			this.mnuItemOpen_Door_Steady.Index = 5;
			this.mnuItemOpen_Door_Steady.Text = "Open Door Steady";
			this.mnuItemOpen_Door_Steady.Click += new System.EventHandler(this.mnuItmOpenDoorSteady_Click);
			// 
			// mnuItemReset_Door
			// 
			this.mnuItemReset_Door.Index = 6;
			this.mnuItemReset_Door.Text = "Close Door";
			this.mnuItemReset_Door.Click += new System.EventHandler(this.mnuItmResetDoor_Click);
			// 
			// mnuItemClose_Door
			// 
			this.mnuItemClose_Door.Index = 7;
			this.mnuItemClose_Door.Text = "Lockdown Door";
			this.mnuItemClose_Door.Click += new System.EventHandler(this.mnuItmCloseDoor_Click);
			// 
			// mnuItemAssoc_Cams
			// 
			this.mnuItemAssoc_Cams.Index = 8;
			this.mnuItemAssoc_Cams.Text = "Associate Cameras";
			this.mnuItemAssoc_Cams.Click += new System.EventHandler(this.mnuItmAssocCams_Click);
			// 
			// imgLstCamImages
			// 
			this.imgLstCamImages.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgLstCamImages.ImageStream")));
			this.imgLstCamImages.TransparentColor = System.Drawing.Color.Transparent;
			this.imgLstCamImages.Images.SetKeyName(0, "");
			this.imgLstCamImages.Images.SetKeyName(1, "");
			this.imgLstCamImages.Images.SetKeyName(2, "");
			this.imgLstCamImages.Images.SetKeyName(3, "");
			this.imgLstCamImages.Images.SetKeyName(4, "");
			this.imgLstCamImages.Images.SetKeyName(5, "");
			this.imgLstCamImages.Images.SetKeyName(6, "");
			this.imgLstCamImages.Images.SetKeyName(7, "");
			this.imgLstCamImages.Images.SetKeyName(8, "");
			this.imgLstCamImages.Images.SetKeyName(9, "");
			this.imgLstCamImages.Images.SetKeyName(ALERT_NORTHEAST, "");
			this.imgLstCamImages.Images.SetKeyName(ALERT_EAST, "");
			this.imgLstCamImages.Images.SetKeyName(ALERT_SOUTHEAST, "");
			this.imgLstCamImages.Images.SetKeyName(ALERT_SOUTH, "");
			this.imgLstCamImages.Images.SetKeyName(ALERT_SOUTHWEST, "");
			this.imgLstCamImages.Images.SetKeyName(ALERT_WEST, "");
			this.imgLstCamImages.Images.SetKeyName(16, "");
			this.imgLstCamImages.Images.SetKeyName(ALERT_PTZ, "");
			// 
			// ctxtmnuLblReader
			// 
			this.ctxtmnuLblReader.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							 this.mnuPlayLiveVideo,
																							 this.mnuPlayLargeLiveVideo,
																							 this.mnuListCameraMaps,
																							 this.mnuAckAllAlert});
			// 
			// mnuPlayLiveVideo
			// 
			this.mnuPlayLiveVideo.Index = 0;
			this.mnuPlayLiveVideo.Text = "Play LiveVideo";
			this.mnuPlayLiveVideo.Click += new System.EventHandler(this.mnuPlayLiveVideo_Click);
			// 
			// mnuPlayLargeLiveVideo
			// 
			this.mnuPlayLargeLiveVideo.Index = 1;
			this.mnuPlayLargeLiveVideo.Text = "Play LiveVideo (Large)";
			this.mnuPlayLargeLiveVideo.Click += new System.EventHandler(this.mnuPlayLargeLiveVideo_Click);
			// 
			// mnuListCameraMaps
			// 
			this.mnuListCameraMaps.Index = 2;
			this.mnuListCameraMaps.Text = "List Camera Maps";
			this.mnuListCameraMaps.Click += new System.EventHandler(this.mnuListCameraMaps_Click);
			// 
			// mnuAckAllAlert
			// 
			this.mnuAckAllAlert.Index = 3;
			this.mnuAckAllAlert.Text = "Acknowledge All  Alerts";
			this.mnuAckAllAlert.Click += new System.EventHandler(this.mnuAckAllAlert_Click);
			// 
			// ctxtmnuServerTree
			// 
			this.ctxtmnuServerTree.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							  this.mnuItmOpenAllDoors,
																							  this.mnuItmOpenAllDoorsSteady,
																							  this.mnuItmCloseAllDoors,
																							  this.mnuItmResetAllDoors,
																							  this.mnuItmRefreshConn});
			// 
			// mnuItmOpenAllDoors
			// 
			this.mnuItmOpenAllDoors.Index = 0;
			this.mnuItmOpenAllDoors.Text = "Open All Doors";
			this.mnuItmOpenAllDoors.Click += new System.EventHandler(this.mnuItmOpenAllDoors_Click);
			// 
			// mnuItmOpenAllDoorsSteady
			// 
			this.mnuItmOpenAllDoorsSteady.Index = 1;
			this.mnuItmOpenAllDoorsSteady.Text = "Open All Doors Steady";
			this.mnuItmOpenAllDoorsSteady.Click += new System.EventHandler(this.mnuItmOpenAllDoorsSteady_Click);
			// 
			// mnuItmCloseAllDoors
			// 
			this.mnuItmCloseAllDoors.Index = 2;
			this.mnuItmCloseAllDoors.Text = "Lockdown All Doors";
			this.mnuItmCloseAllDoors.Click += new System.EventHandler(this.mnuItmCloseAllDoors_Click);
			// 
			// mnuItmResetAllDoors
			// 
			this.mnuItmResetAllDoors.Index = 3;
			this.mnuItmResetAllDoors.Text = "Close All Doors";
			this.mnuItmResetAllDoors.Click += new System.EventHandler(this.mnuItmResetAllDoors_Click);
			// 
			// mnuItmRefreshConn
			// 
			this.mnuItmRefreshConn.Index = 4;
			this.mnuItmRefreshConn.Text = "Refresh ";
			this.mnuItmRefreshConn.Click += new System.EventHandler(this.mnuItmRefreshConn_Click);
			// 
			// MapCreator
			// 
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.panelTop);
			this.Controls.Add(this.panelCmdBtn);
			this.ForeColor = System.Drawing.Color.Black;
			this.Name = "MapCreator";
			this.Size = new System.Drawing.Size(848, 504);
			this.Load += new System.EventHandler(this.MapCreator_Load);
			this.panelCmdBtn.ResumeLayout(false);
			this.panelOVLogo.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.picOVLogo)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.picLink)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.picMap)).EndInit();
			this.panelLeft.ResumeLayout(false);
			this.panelTVw2_ToolBx.ResumeLayout(false);
			this.panelTreeView2.ResumeLayout(false);
			this.panelMapCmdBtn.ResumeLayout(false);
			this.panelToolBox.ResumeLayout(false);
			this.panelVideoCmdBtn.ResumeLayout(false);
			this.panelTreeView1.ResumeLayout(false);
			this.panelCameraCmdBtn.ResumeLayout(false);
			this.panelRight.ResumeLayout(false);
			this.panelPicBox.ResumeLayout(false);
			this.panelPicBox.PerformLayout();
			this.panelPicTopDetails.ResumeLayout(false);
			this.panelFillDetails.ResumeLayout(false);
			this.panelFillDetails.PerformLayout();
			this.panelRightDetails.ResumeLayout(false);
			this.panelTop.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
	}
}
