namespace CreateMapActivex
{
    partial class frmAssociateCam
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAssociateCam));
            this.TreeviewCam = new ZTreeViewSearch.ztvSearchCtrl();
            this.lblPrimaryCam = new System.Windows.Forms.Label();
            this.lblSecondaryCams = new System.Windows.Forms.Label();
            this.lstBoxSecondaryCams = new System.Windows.Forms.CheckedListBox();
            this.addPrimaryCam = new ZButton.ZButton();
            this.removePrimaryCam = new ZButton.ZButton();
            this.addSecondaryCams = new ZButton.ZButton();
            this.removeSecondaryCams = new ZButton.ZButton();
            this.btnDone = new ZButton.ZButton();
            this.btnCancel = new ZButton.ZButton();
            this.txtBoxPrimaryCam = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // TreeviewCam
            // 
            this.TreeviewCam.AutoSize = true;
            this.TreeviewCam.Location = new System.Drawing.Point(22, 23);
            this.TreeviewCam.Name = "TreeviewCam";
            this.TreeviewCam.SearchPanelVisible = true;
            this.TreeviewCam.Size = new System.Drawing.Size(276, 317);
            this.TreeviewCam.TabIndex = 0;
            this.TreeviewCam.ToolTipVisible = true;
            this.TreeviewCam.TreeView_AllowDrop = false;
            this.TreeviewCam.TreeView_CURSOR_FILE = null;
            this.TreeviewCam.TreeView_SearchResultFont = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TreeviewCam.TreeView_SearchResultForeColor = System.Drawing.Color.Red;
            this.TreeviewCam.TreeView_SelectedNode = null;
            // 
            // lblPrimaryCam
            // 
            this.lblPrimaryCam.AutoSize = true;
            this.lblPrimaryCam.BackColor = System.Drawing.Color.Transparent;
            this.lblPrimaryCam.Location = new System.Drawing.Point(413, 38);
            this.lblPrimaryCam.Name = "lblPrimaryCam";
            this.lblPrimaryCam.Size = new System.Drawing.Size(83, 14);
            this.lblPrimaryCam.TabIndex = 1;
            this.lblPrimaryCam.Text = "Primary Camera";
            // 
            // lblSecondaryCams
            // 
            this.lblSecondaryCams.AutoSize = true;
            this.lblSecondaryCams.BackColor = System.Drawing.Color.Transparent;
            this.lblSecondaryCams.Location = new System.Drawing.Point(413, 172);
            this.lblSecondaryCams.Name = "lblSecondaryCams";
            this.lblSecondaryCams.Size = new System.Drawing.Size(147, 14);
            this.lblSecondaryCams.TabIndex = 3;
            this.lblSecondaryCams.Text = "Secondary Cameras (upto 5)";
            // 
            // lstBoxSecondaryCams
            // 
            this.lstBoxSecondaryCams.AllowDrop = true;
            this.lstBoxSecondaryCams.CheckOnClick = true;
            this.lstBoxSecondaryCams.FormattingEnabled = true;
            this.lstBoxSecondaryCams.Location = new System.Drawing.Point(416, 190);
            this.lstBoxSecondaryCams.Name = "lstBoxSecondaryCams";
            this.lstBoxSecondaryCams.Size = new System.Drawing.Size(221, 139);
            this.lstBoxSecondaryCams.TabIndex = 4;
            // 
            // addPrimaryCam
            // 
            this.addPrimaryCam.BackColor = System.Drawing.Color.Transparent;
            this.addPrimaryCam.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
            this.addPrimaryCam.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.addPrimaryCam.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((int)(((byte)(229)))), ((int)(((byte)(219)))), ((int)(((byte)(196)))));
            this.addPrimaryCam.BorderGradientTopColor = System.Drawing.Color.Gray;
            this.addPrimaryCam.ButtonHoverColor = System.Drawing.Color.Lime;
            this.addPrimaryCam.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
            this.addPrimaryCam.ForeColor = System.Drawing.Color.White;
            this.addPrimaryCam.Location = new System.Drawing.Point(321, 52);
            this.addPrimaryCam.Name = "addPrimaryCam";
            this.addPrimaryCam.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
            this.addPrimaryCam.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
            this.addPrimaryCam.ShadowLength = 3;
            this.addPrimaryCam.Size = new System.Drawing.Size(75, 25);
            this.addPrimaryCam.TabIndex = 5;
            this.addPrimaryCam.Text = "Add";
            this.addPrimaryCam.UseVisualStyleBackColor = true;
            this.addPrimaryCam.Click += new System.EventHandler(this.addPrimaryCam_Click);
            // 
            // removePrimaryCam
            // 
            this.removePrimaryCam.BackColor = System.Drawing.Color.Transparent;
            this.removePrimaryCam.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
            this.removePrimaryCam.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.removePrimaryCam.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((int)(((byte)(229)))), ((int)(((byte)(219)))), ((int)(((byte)(196)))));
            this.removePrimaryCam.BorderGradientTopColor = System.Drawing.Color.Gray;
            this.removePrimaryCam.ButtonHoverColor = System.Drawing.Color.Lime;
            this.removePrimaryCam.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
            this.removePrimaryCam.ForeColor = System.Drawing.Color.White;
            this.removePrimaryCam.Location = new System.Drawing.Point(321, 83);
            this.removePrimaryCam.Name = "removePrimaryCam";
            this.removePrimaryCam.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
            this.removePrimaryCam.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
            this.removePrimaryCam.ShadowLength = 3;
            this.removePrimaryCam.Size = new System.Drawing.Size(75, 25);
            this.removePrimaryCam.TabIndex = 6;
            this.removePrimaryCam.Text = "Remove";
            this.removePrimaryCam.UseVisualStyleBackColor = true;
            this.removePrimaryCam.Click += new System.EventHandler(this.removePrimaryCam_Click);
            // 
            // addSecondaryCams
            // 
            this.addSecondaryCams.BackColor = System.Drawing.Color.Transparent;
            this.addSecondaryCams.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
            this.addSecondaryCams.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.addSecondaryCams.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((int)(((byte)(229)))), ((int)(((byte)(219)))), ((int)(((byte)(196)))));
            this.addSecondaryCams.BorderGradientTopColor = System.Drawing.Color.Gray;
            this.addSecondaryCams.ButtonHoverColor = System.Drawing.Color.Lime;
            this.addSecondaryCams.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
            this.addSecondaryCams.ForeColor = System.Drawing.Color.White;
            this.addSecondaryCams.Location = new System.Drawing.Point(321, 247);
            this.addSecondaryCams.Name = "addSecondaryCams";
            this.addSecondaryCams.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
            this.addSecondaryCams.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
            this.addSecondaryCams.ShadowLength = 3;
            this.addSecondaryCams.Size = new System.Drawing.Size(75, 25);
            this.addSecondaryCams.TabIndex = 7;
            this.addSecondaryCams.Text = "Add";
            this.addSecondaryCams.UseVisualStyleBackColor = true;
            this.addSecondaryCams.Click += new System.EventHandler(this.addSecondaryCams_Click);
            // 
            // removeSecondaryCams
            // 
            this.removeSecondaryCams.BackColor = System.Drawing.Color.Transparent;
            this.removeSecondaryCams.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
            this.removeSecondaryCams.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.removeSecondaryCams.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((int)(((byte)(229)))), ((int)(((byte)(219)))), ((int)(((byte)(196)))));
            this.removeSecondaryCams.BorderGradientTopColor = System.Drawing.Color.Gray;
            this.removeSecondaryCams.ButtonHoverColor = System.Drawing.Color.Lime;
            this.removeSecondaryCams.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
            this.removeSecondaryCams.ForeColor = System.Drawing.Color.White;
            this.removeSecondaryCams.Location = new System.Drawing.Point(321, 278);
            this.removeSecondaryCams.Name = "removeSecondaryCams";
            this.removeSecondaryCams.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
            this.removeSecondaryCams.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
            this.removeSecondaryCams.ShadowLength = 3;
            this.removeSecondaryCams.Size = new System.Drawing.Size(75, 25);
            this.removeSecondaryCams.TabIndex = 8;
            this.removeSecondaryCams.Text = "Remove";
            this.removeSecondaryCams.UseVisualStyleBackColor = true;
            this.removeSecondaryCams.Click += new System.EventHandler(this.removeSecondaryCams_Click);
            // 
            // btnDone
            // 
            this.btnDone.BackColor = System.Drawing.Color.Transparent;
            this.btnDone.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
            this.btnDone.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.btnDone.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((int)(((byte)(229)))), ((int)(((byte)(219)))), ((int)(((byte)(196)))));
            this.btnDone.BorderGradientTopColor = System.Drawing.Color.Gray;
            this.btnDone.ButtonHoverColor = System.Drawing.Color.Lime;
            this.btnDone.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
            this.btnDone.ForeColor = System.Drawing.Color.White;
            this.btnDone.Location = new System.Drawing.Point(251, 365);
            this.btnDone.Name = "btnDone";
            this.btnDone.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
            this.btnDone.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
            this.btnDone.ShadowLength = 3;
            this.btnDone.Size = new System.Drawing.Size(75, 25);
            this.btnDone.TabIndex = 9;
            this.btnDone.Text = "Done";
            this.btnDone.UseVisualStyleBackColor = true;
            this.btnDone.Click += new System.EventHandler(this.btnDone_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.BackColor = System.Drawing.Color.Transparent;
            this.btnCancel.BackgroundGradientBottomColor = System.Drawing.Color.Silver;
            this.btnCancel.BackgroundGradientTopColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.btnCancel.BorderGradientBottomColor = System.Drawing.Color.FromArgb(((int)(((byte)(229)))), ((int)(((byte)(219)))), ((int)(((byte)(196)))));
            this.btnCancel.BorderGradientTopColor = System.Drawing.Color.Gray;
            this.btnCancel.ButtonHoverColor = System.Drawing.Color.Lime;
            this.btnCancel.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal;
            this.btnCancel.ForeColor = System.Drawing.Color.White;
            this.btnCancel.Location = new System.Drawing.Point(342, 364);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy;
            this.btnCancel.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue;
            this.btnCancel.ShadowLength = 3;
            this.btnCancel.Size = new System.Drawing.Size(75, 25);
            this.btnCancel.TabIndex = 10;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // txtBoxPrimaryCam
            // 
            this.txtBoxPrimaryCam.Location = new System.Drawing.Point(416, 55);
            this.txtBoxPrimaryCam.Name = "txtBoxPrimaryCam";
            this.txtBoxPrimaryCam.Size = new System.Drawing.Size(221, 20);
            this.txtBoxPrimaryCam.TabIndex = 11;
            // 
            // frmAssociateCam
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(653, 402);
            this.Controls.Add(this.txtBoxPrimaryCam);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnDone);
            this.Controls.Add(this.removeSecondaryCams);
            this.Controls.Add(this.addSecondaryCams);
            this.Controls.Add(this.removePrimaryCam);
            this.Controls.Add(this.addPrimaryCam);
            this.Controls.Add(this.lstBoxSecondaryCams);
            this.Controls.Add(this.lblSecondaryCams);
            this.Controls.Add(this.lblPrimaryCam);
            this.Controls.Add(this.TreeviewCam);
            this.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmAssociateCam";
            this.Text = "Associate Cameras with Door Reader";
            this.Load += new System.EventHandler(this.frmAssociateCam_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private ZTreeViewSearch.ztvSearchCtrl TreeviewCam;
        private System.Windows.Forms.Label lblPrimaryCam;
        private System.Windows.Forms.Label lblSecondaryCams;
        private System.Windows.Forms.CheckedListBox lstBoxSecondaryCams;
        private ZButton.ZButton addPrimaryCam;
        private ZButton.ZButton removePrimaryCam;
        private ZButton.ZButton addSecondaryCams;
        private ZButton.ZButton removeSecondaryCams;
        private ZButton.ZButton btnDone;
        private ZButton.ZButton btnCancel;
        private System.Windows.Forms.TextBox txtBoxPrimaryCam;
    }
}
