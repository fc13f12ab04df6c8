using DlgVerifyCtrl.Properties;
using System;
using System.Security.Cryptography;
using System.IO;
using System.Windows.Forms;
namespace DlgVerifyCtrl
{
    partial class DlgVerify
    {
        enum eFileType
        { 
            ACC,
            ISO,
            UNKNOWN
        }
        
        enum eVerify 
        {
            eACCStart,
            eISOStart,
            eISOContinue,
            eVideo,
            eAudio,
            eText,
            eComplete,
            eBlink
        };

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            if (mGraphics != null) mGraphics.Dispose();
            if (mImgVerifyLib != null)
            {
                closeImgFile();
            }
            base.Dispose(disposing);
        }
        
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DlgVerify));
            this.btnOpen = new System.Windows.Forms.Button();
            this.lblFilePath = new System.Windows.Forms.Label();
            this.lblFileName = new System.Windows.Forms.Label();
            this.lblSize = new System.Windows.Forms.Label();
            this.lblSystemName = new System.Windows.Forms.Label();
            this.lblFilePathTxt = new System.Windows.Forms.Label();
            this.lblFileNameTxt = new System.Windows.Forms.Label();
            this.lblSizeTxt = new System.Windows.Forms.Label();
            this.lblSystemNameTxt = new System.Windows.Forms.Label();
            this.dataGridStreamInfo = new System.Windows.Forms.DataGridView();
            this.colStreamType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colStartTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colEndTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colFrames = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.progBarStreamVerify = new System.Windows.Forms.ProgressBar();
            this.lblProcessing = new System.Windows.Forms.Label();
            this.lblPassed = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.lblChecksum = new System.Windows.Forms.Label();
            this.lblCheckSumValue = new System.Windows.Forms.Label();
            this.lblCheckSumTextMsg = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridStreamInfo)).BeginInit();
            this.SuspendLayout();
            // 
            // btnOpen
            // 
            this.btnOpen.Location = new System.Drawing.Point(13, 13);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(75, 23);
            this.btnOpen.TabIndex = 0;
            this.btnOpen.Text = "Open";
            this.btnOpen.UseVisualStyleBackColor = true;
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // lblFilePath
            // 
            this.lblFilePath.AutoSize = true;
            this.lblFilePath.Location = new System.Drawing.Point(23, 57);
            this.lblFilePath.Name = "lblFilePath";
            this.lblFilePath.Size = new System.Drawing.Size(54, 13);
            this.lblFilePath.TabIndex = 2;
            this.lblFilePath.Text = "File Path: ";
            // 
            // lblFileName
            // 
            this.lblFileName.AutoSize = true;
            this.lblFileName.Location = new System.Drawing.Point(23, 87);
            this.lblFileName.Name = "lblFileName";
            this.lblFileName.Size = new System.Drawing.Size(57, 13);
            this.lblFileName.TabIndex = 3;
            this.lblFileName.Text = "File Name:";
            // 
            // lblSize
            // 
            this.lblSize.AutoSize = true;
            this.lblSize.Location = new System.Drawing.Point(23, 117);
            this.lblSize.Name = "lblSize";
            this.lblSize.Size = new System.Drawing.Size(30, 13);
            this.lblSize.TabIndex = 4;
            this.lblSize.Text = "Size:";
            // 
            // lblSystemName
            // 
            this.lblSystemName.AutoSize = true;
            this.lblSystemName.Location = new System.Drawing.Point(312, 117);
            this.lblSystemName.Name = "lblSystemName";
            this.lblSystemName.Size = new System.Drawing.Size(75, 13);
            this.lblSystemName.TabIndex = 5;
            this.lblSystemName.Text = "System Name:";
            // 
            // lblFilePathTxt
            // 
            this.lblFilePathTxt.AutoSize = true;
            this.lblFilePathTxt.Location = new System.Drawing.Point(74, 57);
            this.lblFilePathTxt.Name = "lblFilePathTxt";
            this.lblFilePathTxt.Size = new System.Drawing.Size(0, 13);
            this.lblFilePathTxt.TabIndex = 6;
            // 
            // lblFileNameTxt
            // 
            this.lblFileNameTxt.AutoSize = true;
            this.lblFileNameTxt.Location = new System.Drawing.Point(86, 87);
            this.lblFileNameTxt.Name = "lblFileNameTxt";
            this.lblFileNameTxt.Size = new System.Drawing.Size(0, 13);
            this.lblFileNameTxt.TabIndex = 7;
            // 
            // lblSizeTxt
            // 
            this.lblSizeTxt.AutoSize = true;
            this.lblSizeTxt.Location = new System.Drawing.Point(53, 117);
            this.lblSizeTxt.Name = "lblSizeTxt";
            this.lblSizeTxt.Size = new System.Drawing.Size(0, 13);
            this.lblSizeTxt.TabIndex = 8;
            // 
            // lblSystemNameTxt
            // 
            this.lblSystemNameTxt.AutoSize = true;
            this.lblSystemNameTxt.Location = new System.Drawing.Point(393, 117);
            this.lblSystemNameTxt.Name = "lblSystemNameTxt";
            this.lblSystemNameTxt.Size = new System.Drawing.Size(0, 13);
            this.lblSystemNameTxt.TabIndex = 9;
            // 
            // dataGridStreamInfo
            // 
            this.dataGridStreamInfo.AllowUserToOrderColumns = true;
            this.dataGridStreamInfo.BackgroundColor = System.Drawing.SystemColors.ControlLight;
            this.dataGridStreamInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridStreamInfo.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colStreamType,
            this.colName,
            this.colStartTime,
            this.colEndTime,
            this.colFrames});
            this.dataGridStreamInfo.Location = new System.Drawing.Point(26, 161);
            this.dataGridStreamInfo.Name = "dataGridStreamInfo";
            this.dataGridStreamInfo.Size = new System.Drawing.Size(644, 231);
            this.dataGridStreamInfo.TabIndex = 10;
            this.dataGridStreamInfo.Visible = false;
            // 
            // colStreamType
            // 
            this.colStreamType.HeaderText = "Stream Type";
            this.colStreamType.Name = "colStreamType";
            // 
            // colName
            // 
            this.colName.HeaderText = "Name";
            this.colName.Name = "colName";
            // 
            // colStartTime
            // 
            this.colStartTime.HeaderText = "Start Time";
            this.colStartTime.Name = "colStartTime";
            this.colStartTime.Width = 150;
            // 
            // colEndTime
            // 
            this.colEndTime.HeaderText = "End Time";
            this.colEndTime.Name = "colEndTime";
            this.colEndTime.Width = 150;
            // 
            // colFrames
            // 
            this.colFrames.HeaderText = "Frames";
            this.colFrames.Name = "colFrames";
            // 
            // progBarStreamVerify
            // 
            this.progBarStreamVerify.Location = new System.Drawing.Point(26, 160);
            this.progBarStreamVerify.Name = "progBarStreamVerify";
            this.progBarStreamVerify.Size = new System.Drawing.Size(644, 17);
            this.progBarStreamVerify.TabIndex = 11;
            this.progBarStreamVerify.Visible = false;
            // 
            // lblProcessing
            // 
            this.lblProcessing.AutoSize = true;
            this.lblProcessing.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.lblProcessing.Location = new System.Drawing.Point(23, 144);
            this.lblProcessing.Name = "lblProcessing";
            this.lblProcessing.Size = new System.Drawing.Size(59, 13);
            this.lblProcessing.TabIndex = 12;
            this.lblProcessing.Text = "Processing";
            this.lblProcessing.Visible = false;
            // 
            // lblPassed
            // 
            this.lblPassed.AutoSize = true;
            this.lblPassed.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.lblPassed.Location = new System.Drawing.Point(338, 404);
            this.lblPassed.Name = "lblPassed";
            this.lblPassed.Size = new System.Drawing.Size(42, 13);
            this.lblPassed.TabIndex = 13;
            this.lblPassed.Text = "Passed";
            this.lblPassed.Visible = false;
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(510, 447);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(73, 25);
            this.btnClose.TabIndex = 14;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // lblChecksum
            // 
            this.lblChecksum.AutoSize = true;
            this.lblChecksum.Location = new System.Drawing.Point(23, 144);
            this.lblChecksum.Name = "lblChecksum";
            this.lblChecksum.Size = new System.Drawing.Size(60, 13);
            this.lblChecksum.TabIndex = 15;
            this.lblChecksum.Text = "MD5 Sum: ";
            this.lblChecksum.Visible = false;
            // 
            // lblCheckSumValue
            // 
            this.lblCheckSumValue.AutoSize = true;
            this.lblCheckSumValue.Location = new System.Drawing.Point(89, 145);
            this.lblCheckSumValue.MaximumSize = new System.Drawing.Size(300, 0);
            this.lblCheckSumValue.Name = "lblCheckSumValue";
            this.lblCheckSumValue.Size = new System.Drawing.Size(0, 13);
            this.lblCheckSumValue.TabIndex = 16;
            this.lblCheckSumValue.Visible = false;
            // 
            // lblCheckSumTextMsg
            // 
            this.lblCheckSumTextMsg.AutoSize = true;
            this.lblCheckSumTextMsg.Location = new System.Drawing.Point(89, 180);
            this.lblCheckSumTextMsg.MaximumSize = new System.Drawing.Size(500, 0);
            this.lblCheckSumTextMsg.Name = "lblCheckSumTextMsg";
            this.lblCheckSumTextMsg.Size = new System.Drawing.Size(0, 13);
            this.lblCheckSumTextMsg.TabIndex = 17;
            this.lblCheckSumTextMsg.Visible = false;
            // 
            // DlgVerify
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.ClientSize = new System.Drawing.Size(691, 507);
            this.Controls.Add(this.lblCheckSumTextMsg);
            this.Controls.Add(this.lblCheckSumValue);
            this.Controls.Add(this.lblChecksum);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.lblPassed);
            this.Controls.Add(this.lblProcessing);
            this.Controls.Add(this.progBarStreamVerify);
            this.Controls.Add(this.dataGridStreamInfo);
            this.Controls.Add(this.lblSystemNameTxt);
            this.Controls.Add(this.lblSizeTxt);
            this.Controls.Add(this.lblFileNameTxt);
            this.Controls.Add(this.lblFilePathTxt);
            this.Controls.Add(this.lblSystemName);
            this.Controls.Add(this.lblSize);
            this.Controls.Add(this.lblFileName);
            this.Controls.Add(this.lblFilePath);
            this.Controls.Add(this.btnOpen);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "DlgVerify";
            this.Text = "Verify exported file";
            this.Load += new System.EventHandler(this.Form1_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridStreamInfo)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        public void SetFormIcon(string filename)
        {
            Icon = new System.Drawing.Icon(filename);
        }
        

        private void initACCElements()
        {
            mbPassed = false;
            mStreamIndex = 0;
            mImgVerifyLib = new com.ImgVerify.ImgVerify();
            eState = eVerify.eACCStart;
            initTimer();
        }

        private void initISOElements()
        {
            eState = eVerify.eISOStart;
            initTimer();
        }

        private void initTimer()
        {
            this.mTimer = new System.Timers.Timer(TIMER_INTERVAL);
            this.mTimer.Elapsed += new System.Timers.ElapsedEventHandler(mTimer_Elapsed);
            this.mTimer.SynchronizingObject = this;
        }

        private void processFile(string fileName)
        {
            getFileInfo(fileName);
            if (mFileType == eFileType.ACC)
            {
                processACCFile(fileName);
            }
            else if(mFileType == eFileType.ISO)
            {
                processISOImgFile(fileName);
            }
            else
            {
                showFileExtError();
            }
        }

        private void processACCFile(string fullFileName)
        {
            initACCElements();
            if (mImgVerifyLib.Open(fullFileName))
            {
                mbPassed = true;
                eState = eVerify.eACCStart;
                mTimer.Start();
                btnOpen.Visible = false;
            }
            else
            {
                MessageBox.Show("Could not open ACC IMG file!", "VxClient", MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
        }

        private void processISOImgFile(string fullFileName)
        {
            initISOElements();
            lblSystemNameTxt.Text = "N/A";
            dataGridStreamInfo.Visible = false;
            FileStream fs = null;
            try
            {
                fs = System.IO.File.OpenRead(fullFileName);
                string md5Hex = BitConverter.ToString(new MD5CryptoServiceProvider().ComputeHash(fs)).Replace("-", "").ToLower();
                mTimer.Enabled = false;
                progBarStreamVerify.Visible = false;
                lblProcessing.Visible = false;

                lblChecksum.Visible = true;
                lblCheckSumValue.Visible = true;
                lblCheckSumValue.ForeColor = System.Drawing.Color.Blue;
                lblCheckSumValue.Text = md5Hex.ToUpper();
                lblCheckSumTextMsg.Visible = true;
                lblCheckSumTextMsg.ForeColor = System.Drawing.Color.Black;
                lblCheckSumTextMsg.Text = ISO_MD5_Success_Text;
                btnOpen.Visible = false;
            }
            catch (Exception)
            {
                MessageBox.Show("Cannot open ISO image file!", "VxClient", MessageBoxButtons.OK,
                MessageBoxIcon.Error);
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }
        }

        private void showFileExtError()
        {
            MessageBox.Show("Unknown file extension!", "VxClient", MessageBoxButtons.OK,
                   MessageBoxIcon.Error);
        }

        private void getFileInfo(string fileName)
        {
            FileInfo fileInfo = new FileInfo(fileName);

            lblFileNameTxt.Text = fileInfo.Name;
            lblFilePathTxt.Text = fileInfo.DirectoryName;

            if (fileInfo.Extension.Trim().ToUpper().Contains(ACC_EXT) || fileInfo.Extension.Trim().ToUpper().Contains(IMG_EXT))
            {
                mFileType = eFileType.ACC;
            }
            else if (fileInfo.Extension.Trim().ToUpper().Contains(ISO_EXT))
            {
                mFileType = eFileType.ISO;
            }
            else
            {
                mFileType = eFileType.UNKNOWN;
            }

            double value = 0;
            string formatter = "F2";
            if (fileInfo.Length >= ONE_TERABYTE)
            {
                value = (double)fileInfo.Length / ONE_TERABYTE;
                lblSizeTxt.Text = value.ToString(formatter) + TB_FMT;
            }
            else if (fileInfo.Length >= ONE_GIGABYTE)
            {
                value = (double)fileInfo.Length / ONE_GIGABYTE;
                lblSizeTxt.Text = value.ToString(formatter) + GB_FMT;
            }
            else if (fileInfo.Length >= ONE_MEGABYTE)
            {
                value = (double)fileInfo.Length / ONE_MEGABYTE;
                lblSizeTxt.Text = value.ToString(formatter) + MB_FMT;
            }
            else
            {
                value = (double)fileInfo.Length / ONE_KILOBYTE;
                lblSizeTxt.Text = value.ToString(formatter) + KB_FMT;
            }
        }

        private void setACCUIElements()
        {
            mGraphics = this.CreateGraphics();
            lblSystemNameTxt.Text = mImgVerifyLib.SiteName;
            setCommonUIElements();            
            
            progBarStreamVerify.Maximum = mImgVerifyLib.NumVideoStreams + mImgVerifyLib.NumAudioStreams + mImgVerifyLib.NumTextStreams;

            int circleWidth = 60;
            int wLoc = circleWidth / 3;
            int yLoc = 40;
            int hLoc = circleWidth;
            int lLoc = circleWidth;

            mCircleRect = new System.Drawing.Rectangle(this.Width / 2 - wLoc, dataGridStreamInfo.Location.Y + dataGridStreamInfo.Height + yLoc, hLoc, lLoc);
            mBlinkCount = 0;
        }

        private void setISOUIElements()
        {
            setCommonUIElements();            
            progBarStreamVerify.Maximum = 20;
        }

        private void setCommonUIElements()
        {
            lblProcessing.Visible = true;
            progBarStreamVerify.Minimum = 0;
            progBarStreamVerify.Step = 1;
            progBarStreamVerify.Value = 0;
            progBarStreamVerify.Visible = true;
        }

        private void Add(ValroRix.VDBStreamTypes eType, long stream_index)
        {
           
            com.ImgVerify.IncVerifyItem item = new com.ImgVerify.IncVerifyItem();
            if (mImgVerifyLib.FillItem(item, eType, stream_index))
            {
                progBarStreamVerify.PerformStep();
                AddToDataGrid(item);
            }
            else
            {
                mbPassed = false;
            }
        }

        private void AddToDataGrid(com.ImgVerify.IncVerifyItem item)
        {
            String[] row = new String[] { item.Type, item.Name, item.StartDate.ToString(),
                item.EndDate.ToString(), item.Frames.ToString() };
            dataGridStreamInfo.Rows.Add(row);
        }

        private void DrawCircle(bool bOn)
        {
            if (mGraphics != null)
            {
                System.Drawing.SolidBrush brush;
                System.Drawing.Pen pen = new System.Drawing.Pen(System.Drawing.Brushes.Black);
                if (bOn)
                {
                    if (mbPassed)
                    {
                        brush = new System.Drawing.SolidBrush(System.Drawing.Color.Lime);
                    }
                    else
                    {
                        brush = new System.Drawing.SolidBrush(System.Drawing.Color.Red);
                    }
                }
                else
                {
                    brush = new System.Drawing.SolidBrush(System.Drawing.Color.Teal);
                }
                mGraphics.DrawEllipse(pen, mCircleRect);
                mGraphics.FillEllipse(brush, mCircleRect);

                brush.Dispose();
                pen.Dispose();
            }
        }

        private void closeImgFile()
        {
            try
            {
                mImgVerifyLib.Close();
            }
            catch (System.NullReferenceException)
            {
                //Library ACC IMG file not open!
            }
            catch (Exception)
            {
                //Library cannot close the ACC IMG file!
            }
        }

        private void Form1_Load(object sender, EventArgs e)
        {
        }

        private void btnOpen_Click(object sender, EventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.Title = "Choose ACC file";
            openFileDialog.InitialDirectory = "C:\\";
            openFileDialog.Filter = "ACC files or ISO Images (*.img, *.iso)| *.img; *.IMG; *.iso; *.ISO ";
            openFileDialog.FilterIndex = 1;
            openFileDialog.Multiselect = false;

            //Restore the directory to the previously selected 
            //directory before closing.
            openFileDialog.RestoreDirectory = true;

            DialogResult result = openFileDialog.ShowDialog();
            if (result == DialogResult.OK)
            {
                processFile(openFileDialog.FileName);
            }
        }

        private void mTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            // Processing state
            switch (eState)
            {
                
                case eVerify.eACCStart:
                    {
                        setACCUIElements();
                        eState = eVerify.eVideo;
                        break;
                    }
                case eVerify.eISOStart:
                    {
                        setISOUIElements();
                        eState = eVerify.eISOContinue;
                        break;
                    }
                case eVerify.eISOContinue:
                    {
                        progBarStreamVerify.PerformStep();
                        break;
                    }
                case eVerify.eVideo:
                    {
                        if (mStreamIndex < mImgVerifyLib.NumVideoStreams)
                        {
                            Add(ValroRix.VDBStreamTypes.eVDBVideoStream, mStreamIndex++);
                        }
                        else
                        {
                            mStreamIndex = 0;
                            eState = eVerify.eAudio;
                        }
                        break;
                    }
                case eVerify.eAudio:
                    {
                        if (mStreamIndex < mImgVerifyLib.NumAudioStreams)
                        {
                            Add(ValroRix.VDBStreamTypes.eVDBAudioStream, mStreamIndex++);
                        }
                        else
                        {
                            mStreamIndex = 0;
                            eState = eVerify.eText;
                        }
                        break;
                    }
                case eVerify.eText:
                    {
                        if (mStreamIndex < mImgVerifyLib.NumTextStreams)
                        {
                            Add(ValroRix.VDBStreamTypes.eVDBTextStream, mStreamIndex++);
                        }
                        else
                        {
                            mStreamIndex = 0;
                            eState = eVerify.eComplete;
                        }
                        break;
                    }
                case eVerify.eComplete:
                    {
                        lblProcessing.Text = "Stream Information";
                        progBarStreamVerify.Visible = false;
                        dataGridStreamInfo.Visible = true;
                        lblPassed.Text = mbPassed ? "Passed" : "Failed";
                        lblPassed.Visible = true;
                        eState = eVerify.eBlink;
                        break;
                    }
                case eVerify.eBlink:
                    {
                        if (mBlinkCount++ > STOP_BLINK)
                        {
                            mTimer.Enabled = false;
                        }
                        else
                        {
                            DrawCircle((mBlinkCount % 2 == 0) ? false : true);
                        }
                    }
                    break;
            }
       }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        const int TIMER_INTERVAL = 100;
        const int STOP_BLINK = 30;

        const double ONE_KILOBYTE = 1024.0;
        const double ONE_MEGABYTE = 1048576.0;
        const double ONE_GIGABYTE = 1073741824.0;
        const double ONE_TERABYTE = 1099511627776.0;

        const string KB_FMT = " KB";
        const string MB_FMT = " MB";
        const string GB_FMT = " GB";
        const string TB_FMT = " TB";

        const string ACC_EXT = "ACC";
        const string IMG_EXT = "IMG";
        
        const string ISO_EXT = "ISO";

        const string ISO_MD5_Success_Text = "Compare this MD5 Sum with the MD5 Sum generated on the NVR for this clip.  The clip is genuine if the MD5 Sums are identical.";

        eFileType mFileType;
        com.ImgVerify.ImgVerify mImgVerifyLib;
        eVerify eState;
        int mStreamIndex;
        int mBlinkCount;
        System.Drawing.Graphics mGraphics;
        System.Drawing.Rectangle mCircleRect;
        System.Timers.Timer mTimer;
        bool mbPassed;

        bool mIsInit;

        private System.Windows.Forms.Button btnOpen;
        private System.Windows.Forms.Label lblFilePath;
        private System.Windows.Forms.Label lblFileName;
        private System.Windows.Forms.Label lblSize;
        private System.Windows.Forms.Label lblSystemName;
        private System.Windows.Forms.Label lblFilePathTxt;
        private System.Windows.Forms.Label lblFileNameTxt;
        private System.Windows.Forms.Label lblSizeTxt;
        private System.Windows.Forms.Label lblSystemNameTxt;
        private System.Windows.Forms.DataGridView dataGridStreamInfo;
        private System.Windows.Forms.DataGridViewTextBoxColumn colStreamType;
        private System.Windows.Forms.DataGridViewTextBoxColumn colName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colStartTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colEndTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colFrames;
        private System.Windows.Forms.ProgressBar progBarStreamVerify;
        private System.Windows.Forms.Label lblProcessing;
        private System.Windows.Forms.Label lblPassed;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Label lblChecksum;
        private System.Windows.Forms.Label lblCheckSumValue;
        private System.Windows.Forms.Label lblCheckSumTextMsg;
        
    }
}
