/*
 * Joins several recorded video clips into one file by running an external combiner executable from
 * the application folder on a background thread, and shows progress in a label, a progress bar and
 * a link label. StartCombiningMpeg4ACC stores and quotes the input and output paths.
 * CombineMpeg4Files then builds the command line and reads the tool's standard output line by line
 * for progress and errors. It finishes directly for H264, or for ACC hands the combined file to
 * the moACCAVI COM object for export to AVI, whose ProcessEvent callbacks then report progress and
 * completion. The quoted destination path, the quoted input array and the in-progress flag are
 * shared by the worker thread, the UI thread and the COM callbacks, and UI updates from other
 * threads go through Invoke-based helpers.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Diagnostics;
using System.Threading;
using System.IO;
using NVRAVIEXPORTCOMLib;

namespace com.mivibex.Controls.VideoJoiner
{
    /// <summary>
    /// Hosts three docked controls: a status label on top, a progress bar filling the middle and a
    /// link label at the bottom that shows the finished file.
    /// </summary>
    public class VideoJoinerUsrCtrl : UserControl
    {
        /// <summary>
        /// Combiner command-line switches: ksAdd precedes the first input, ksCat precedes each
        /// later input and ksNew precedes the output path (see CombineMpeg4Files).
        /// </summary>
        private const string ksNew = "-new";
        private const string ksAdd = "-add";
        private const string ksCat = "-cat";

        /// <summary>
        /// Separator between arguments; Init also uses it as the placeholder text and tooltip.
        /// </summary>
        private const string ksSpaceChar = " ";

        /// <summary>
        /// Combiner used for H264 recordings, resolved against Application.StartupPath; ACC
        /// recordings use the executable below.
        /// </summary>
        private const string ksMp4CombinerExecutable = "MP4Box.exe";
        /// <summary>
        /// Executable file which combines ACC files.
        /// </summary>
        private const string ksACCCombinerExecutable = "Mbxacc.exe";

        //error constants
        private const string ksAppendingFile = "Appending file";
        /// <summary>
        /// These texts are searched for as case-sensitive substrings in each line the combiner
        /// prints: an appending line advances progress, an error line marks failure, and a later
        /// saving line clears that failure.
        /// </summary>
        private const string ksError = "Error";
        private const string ksErrorOccuredDuringConversion = "Error occured during conversion, please check error log.";
        private const string ksSavingFile = "Saving file";

        /// <summary>
        /// ksProgress and ksPercent frame the percentage in status text, giving for example
        /// "Processed 50 % ".
        /// </summary>
        private const string ksProgress = "Processed ";
        private const string ksPercent = " % ";

        private const string ksMoreThanOneFileNeededErrMsg = "More than one file needed for combination process to proceed";

        private const string ksCancelled = "Cancelled";

        private const string ksStoppingProcessPlsWait = "Stopping process, please wait..";

        /// <summary>
        /// Error events pass the exception, which is null when the failure came from the combiner's
        /// output, and a message; both events may be raised on the worker thread rather than the UI
        /// thread.
        /// </summary>
        public delegate void ErrorOccuredHandler(Exception ex,string sErr);
        public delegate void OnProcessCompleteHandler(string sOutFileName);

        private IContainer components;
        private ProgressBar pgbarConvertProgress;
        private LinkLabel lnkLblOutputFile;
        internal Label lblCenterTxt;
        private ToolTip tltipLink;

        /// <summary>
        /// COM exporter that turns the combined ACC output into AVI; the constructor wires its
        /// ProcessEvent once.
        /// </summary>
        VelnerioAVIExport moACCAVI; 
        /// <summary>
        /// Running combiner process, kept so StopCombiningMPEG4ACC can kill it.
        /// </summary>
        private Process procCombiner = null;

        /// <summary>
        /// Input paths, wrapped in quotes in place by StartCombiningMpeg4ACC; RestartCombining
        /// reuses the same array.
        /// </summary>
        private string[] msFilePathsArr;
        /// <summary>
        /// Destination name, directory and full path are all stored with surrounding quotes, and
        /// code needing a real path trims the quotes. After an AVI export completes, msDestFilePath
        /// is replaced with the AVI path.
        /// </summary>
        private string msDestFilename = null;
        private string msDestFilePath = null;
        private string msDestFileDir = null;

        private Thread mCombinerThread = null;
        private PelneMex.CommonLib.VideoCodec mRecordingVideoCodec = PelneMex.CommonLib.VideoCodec.ACC;
        /// <summary>
        /// Written from the worker thread and the COM callback, and read through IsConverting.
        /// </summary>
        private bool mbConversionInProgress = false;

        /// <summary>
        /// Message codes delivered in the Msg argument of moACCAVI's ProcessEvent.
        /// </summary>
        enum VelnerioVidConvertStatusMessages
        {
            ExpectingMsg = 0,
            Completed = 1,
            Processed = 2,
            Cancelled = 3,
            ErrorOccured = 4
        };

        /// <summary>
        /// Backing delegates for the custom events; they are invoked directly, so handlers run on
        /// whichever thread raises them.
        /// </summary>
        private ErrorOccuredHandler ErrorHandler;
        private OnProcessCompleteHandler CompleteHandler;

        [Description("Fires when error occurs"), Category("Custom")]
        public event ErrorOccuredHandler OnErrorOccured
        {
            add
            {
                ErrorHandler += value;
            }
            remove
            {
                ErrorHandler -= value;
            }
        }

        [Description("Fires when joining of video is completed"), Category("Custom")]
        public event OnProcessCompleteHandler OnProcessComplete
        {
            add
            {
                CompleteHandler += value;
            }
            remove
            {
                CompleteHandler -= value;
            }
        }

        /// <summary>
        /// Creates the exporter and subscribes its progress callback once, so each later export
        /// reports through moACCAVI_ProcessEvent.
        /// </summary>
        public VideoJoinerUsrCtrl()
        {
            InitializeComponent();
            moACCAVI = new VelnerioAVIExport();
            moACCAVI.ProcessEvent += new _IVelnerioAVIExportEvents_ProcessEventEventHandler(moACCAVI_ProcessEvent);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.pgbarConvertProgress = new System.Windows.Forms.ProgressBar();
            this.lnkLblOutputFile = new System.Windows.Forms.LinkLabel();
            this.lblCenterTxt = new System.Windows.Forms.Label();
            this.tltipLink = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // pgbarConvertProgress
            // 
            this.pgbarConvertProgress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pgbarConvertProgress.Location = new System.Drawing.Point(0, 43);
            this.pgbarConvertProgress.Name = "pgbarConvertProgress";
            this.pgbarConvertProgress.Size = new System.Drawing.Size(267, 20);
            this.pgbarConvertProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            this.pgbarConvertProgress.TabIndex = 0;
            // 
            // lnkLblOutputFile
            // 
            this.lnkLblOutputFile.BackColor = System.Drawing.Color.Gray;
            this.lnkLblOutputFile.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.lnkLblOutputFile.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lnkLblOutputFile.Location = new System.Drawing.Point(0, 63);
            this.lnkLblOutputFile.Name = "lnkLblOutputFile";
            this.lnkLblOutputFile.Size = new System.Drawing.Size(267, 60);
            this.lnkLblOutputFile.TabIndex = 28;
            this.lnkLblOutputFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lnkLblOutputFile.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkLblOutputFile_LinkClicked_1);
            // 
            // lblCenterTxt
            // 
            this.lblCenterTxt.BackColor = System.Drawing.Color.Gray;
            this.lblCenterTxt.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblCenterTxt.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCenterTxt.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblCenterTxt.Location = new System.Drawing.Point(0, 0);
            this.lblCenterTxt.Name = "lblCenterTxt";
            this.lblCenterTxt.Size = new System.Drawing.Size(267, 43);
            this.lblCenterTxt.TabIndex = 29;
            this.lblCenterTxt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // VideoJoinerUsrCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pgbarConvertProgress);
            this.Controls.Add(this.lblCenterTxt);
            this.Controls.Add(this.lnkLblOutputFile);
            this.Name = "VideoJoinerUsrCtrl";
            this.Size = new System.Drawing.Size(267, 123);
            this.ResumeLayout(false);
        }

        #endregion

        public bool IsConverting 
        {
            get { return mbConversionInProgress; }
        }
        #region SetTextOnControls

        delegate void SetDestFilenameOnLinkLabelDelegate();
        /// <summary>
        /// Shows msDestFilePath in the link label as a single link covering the whole text, whose
        /// data is that same quoted path. When called from the worker or the COM callback, it
        /// marshals to the UI thread with a blocking Invoke.
        /// </summary>
        private void SetDestFilenameOnLinkLabel()
        {
            if (this.InvokeRequired)
            {
                this.Invoke(new SetDestFilenameOnLinkLabelDelegate(SetDestFilenameOnLinkLabel));
            }
            else
            {
                lnkLblOutputFile.Links.Clear();
                lnkLblOutputFile.Text = msDestFilePath;
                lnkLblOutputFile.Links.Add(0, msDestFilePath.Length, msDestFilePath);
            }
        }

        delegate void SetProgressbarValDelegate(int progressVal);
        /// <summary>
        /// Sets the bar value on the UI thread; the value must lie between the bar's Minimum and
        /// Maximum (0 and 100 by default) or the bar throws.
        /// </summary>
        private void SetProgressbarVal(int progressVal)
        {
            if (this.InvokeRequired)
            {
                this.Invoke(new SetProgressbarValDelegate(SetProgressbarVal), new object[] { progressVal });
            }
            else
            {
                pgbarConvertProgress.Value = progressVal;
            }
        }

        delegate void SetLabelTxtDelegate(string sTxt);
        private void SetLabelTxt(string sTxt)
        {
            if (this.InvokeRequired)
            {
                this.Invoke(new SetLabelTxtDelegate(SetLabelTxt), new object[] { sTxt });
            }
            else
            {
                lblCenterTxt.Text = sTxt;
            }
        }

        #endregion

        /// <summary>
        /// Resets the display to idle: space placeholder in the link and its tooltip, empty bar and
        /// empty label. Only the bar goes through a marshalling helper, so call this on the UI
        /// thread.
        /// </summary>
        public void Init()
        {
            tltipLink.SetToolTip(lnkLblOutputFile, ksSpaceChar);
            lnkLblOutputFile.Text = ksSpaceChar;
            SetProgressbarVal(pgbarConvertProgress.Minimum);
            this.lblCenterTxt.Text = String.Empty;
        }

        /// <summary>
        /// Embeds the input string in quotes.
        /// </summary>
        private string embedStringInQuotes(string s)
        {
            //Embedding the file name in quotes, to handle the intermediate spaces in the file name.
           return "\"" + s + "\"";
        }

        /// <summary>
        /// Stores the destination in the quoted form StartCombiningMpeg4ACC uses. For example,
        /// C:\v\out.mp4 gives name "out.mp4", directory "C:\v" and path "C:\v\out.mp4", each in
        /// quotes; FileInfo throws on an invalid path.
        /// </summary>
        public void SetDestinationFilePath(string sFilePath)
        {
            FileInfo file = new FileInfo(sFilePath);
            msDestFilename = embedStringInQuotes(file.Name);
            msDestFileDir = embedStringInQuotes(file.DirectoryName);
            msDestFilePath = embedStringInQuotes(sFilePath);
        }

        /// <summary>
        /// Validates and prepares a join, then starts CombineMpeg4Files on a background thread and
        /// returns at once; results arrive through the events and controls. Setup exceptions are
        /// reported through OnErrorOccured with the full exception text.
        /// </summary>
        public void StartCombiningMpeg4ACC(string[] sFilePathArr, string sFilePath, PelneMex.CommonLib.VideoCodec recordingCodecType)
        {
            Init();

            try
            {
                this.mRecordingVideoCodec = recordingCodecType;
                this.msFilePathsArr = sFilePathArr;
                FileInfo file = new FileInfo(sFilePath);
                msDestFilename = embedStringInQuotes(file.Name);
                msDestFileDir = embedStringInQuotes(file.DirectoryName);
                msDestFilePath = embedStringInQuotes(sFilePath);
                // Joining needs at least two inputs; with one or none, the label explains why and
                // no thread starts. This writes the label directly, so the method is expected on
                // the UI thread.
                if (msFilePathsArr.Length <= 1)
                {
                    lblCenterTxt.Text = ksMoreThanOneFileNeededErrMsg;
                    return;
                }
                // Removes any existing output first, using the path without its quotes, so the
                // combiner writes a fresh file.
                if (File.Exists(msDestFilePath.Trim('"')))
                {
                    File.Delete(msDestFilePath.Trim('"'));
                }
                // Quotes each input so paths with spaces stay one argument; because arrays are
                // shared by reference, this rewrites the caller's array.
                for (int iChk = 0; iChk <= msFilePathsArr.Length - 1; iChk++)
                {
                    msFilePathsArr[iChk] = embedStringInQuotes(msFilePathsArr[iChk]);
                }
                // A background thread does not keep the application alive on exit; the reference
                // is kept so StopCombiningMPEG4ACC can abort it.
                Thread thrd = mCombinerThread = new Thread(new ThreadStart(CombineMpeg4Files));
                thrd.IsBackground = true;
                thrd.Start();
            }
            catch (Exception ex )
            {
                this.handleError(ex);
                if (ErrorHandler != null)
                {
                    ErrorHandler(ex, ex.ToString());
                } 
            }
        }

        /// <summary>
        /// Runs the join again with the stored, already quoted inputs and destination, so inputs
        /// are not quoted a second time.
        /// </summary>
        public void RestartCombining()
        {
            if (msFilePathsArr.Length <= 1)
            {
                lblCenterTxt.Text = ksMoreThanOneFileNeededErrMsg;
                return;
            }
            if (File.Exists(msDestFilePath.Trim('"')))
            {
                File.Delete(msDestFilePath.Trim('"'));
            }
            Thread thrd = mCombinerThread = new Thread(new ThreadStart(CombineMpeg4Files));
            thrd.IsBackground = true;
            thrd.Start();

        }

        /// <summary>
        /// Cancels whichever stage is running: kills the combiner and waits for it to end, aborts
        /// the worker thread, and cancels the AVI export. It then deletes the partial output and
        /// clears the in-progress flag. The Length check requires that a start call has already set
        /// the file list.
        /// </summary>
        public void StopCombiningMPEG4ACC()
        {
            if (msFilePathsArr.Length <= 1)
            {
                SetLabelTxt(ksCancelled);
                return;
            }
            if (procCombiner != null)
            {
                if (!procCombiner.HasExited)
                {
                    try
                    {
                        procCombiner.Kill();
                        SetLabelTxt(ksStoppingProcessPlsWait);
                        // Waiting here means the file delete below runs only after the combiner
                        // has ended.
                        procCombiner.WaitForExit();
                    }
                    catch (Exception) { }//if process had exited the Kill will throw an exception
                }
            }
            if (mCombinerThread != null)
            {
                if (mCombinerThread.IsAlive)
                {
                    try
                    {
                        mCombinerThread.Abort();
                    }
                    catch (ThreadAbortException)
                    {
                    }
                    catch (Exception) { }//if thread aborted it will throw an exception
                }
            }
            SetLabelTxt(ksCancelled);
            StopExpToAvi();
            try
            {
                if (File.Exists(msDestFilePath.Trim('"')))
                {
                    File.Delete(msDestFilePath.Trim('"'));
                }
            }
            catch (Exception) { }
            mbConversionInProgress = false;
        }

        /// <summary>
        /// Worker thread body. For inputs a, b, c and output d, it runs the combiner with -add "a"
        /// -cat "b" -cat "c" -new "d" and reads its output until end of stream or exit.
        /// </summary>
        private void CombineMpeg4Files()
        {
            try
            {
                StringBuilder combinerArgs = new StringBuilder();
                mbConversionInProgress = true;
                combinerArgs.Append(ksAdd);
                combinerArgs.Append(ksSpaceChar);
                combinerArgs.Append(msFilePathsArr[0]);
                for (int iChk = 1; iChk <= msFilePathsArr.Length - 1; iChk++)
                {
                    combinerArgs.Append(ksSpaceChar);
                    combinerArgs.Append(ksCat);
                    combinerArgs.Append(ksSpaceChar);
                    combinerArgs.Append(msFilePathsArr[iChk]);
                }
                combinerArgs.Append(ksSpaceChar);
                combinerArgs.Append(ksNew);
                combinerArgs.Append(ksSpaceChar);
                combinerArgs.Append(msDestFilePath);

                ProcessStartInfo psInfo = new ProcessStartInfo();
                // Redirecting output requires UseShellExecute to be false; CreateNoWindow hides
                // the console.
                psInfo.RedirectStandardOutput = true;
                psInfo.CreateNoWindow = true;
                psInfo.UseShellExecute = false;

                // Chooses the executable by recording codec; for any other codec FileName stays
                // unset, Process.Start throws and the catch below handles it.
                switch (mRecordingVideoCodec)
                {
                    case PelneMex.CommonLib.VideoCodec.ACC:
                        psInfo.FileName = Path.Combine(Application.StartupPath, ksACCCombinerExecutable);
                        break;
                    case PelneMex.CommonLib.VideoCodec.H264:
                        psInfo.FileName = Path.Combine(Application.StartupPath, ksMp4CombinerExecutable);
                        break;
                    default:
                        break;
                }
                //mp4 combining command
                psInfo.Arguments = combinerArgs.ToString(0, combinerArgs.Length);

                // Progress is the share of inputs already added: iCons starts at 1 for the first
                // input and rises with each appending line. With 4 inputs the lines give 2/4=50,
                // 3/4=75 and 4/4=100; with 3 inputs, 2/3 rounds to 67.
                int iMaxLim = msFilePathsArr.Length;
                int progressVal = 0;

                lock (this)
                {
                    procCombiner = Process.Start(psInfo);

                    int iCons = 1;
                    bool bError = false;
                    while (!procCombiner.HasExited)
                    {
                        string line = procCombiner.StandardOutput.ReadLine();
                        if (line == null)
                        {
                            break;
                        }
                        if (line.Contains(ksAppendingFile))
                        {
                            iCons++;
                            progressVal = Convert.ToInt32(((double)iCons / (double)iMaxLim) * 100);
                            // 100 is not shown while the tool runs; it appears only after a clean
                            // exit below.
                            if (progressVal != 100)
                            {
                                SetProgressbarVal(progressVal);
                                SetLabelTxt("Combining clips, please wait.." + ksProgress + progressVal + ksPercent);
                            }
                        }
                        // An error line raises OnErrorOccured on this thread with a null exception
                        // and shows the line. A later saving line resets bError, so the run then
                        // counts as successful.
                        if (line.Contains(ksError))
                        {
                            bError = true;
                            if (ErrorHandler != null)
                            {
                                ErrorHandler(null, ksErrorOccuredDuringConversion);
                            }
                            SetLabelTxt(ksErrorOccuredDuringConversion + ";" + line);
                        }
                        if (line.Contains(ksSavingFile))
                        {
                            bError = false;
                            SetLabelTxt(ksSavingFile);
                        }
                    }
                    // Makes sure the process has fully exited when the loop ends on a null line.
                    procCombiner.WaitForExit();

                    // Completion steps run only with no outstanding error and progress at exactly
                    // 100, meaning one appending line for every input after the first. ACC output
                    // goes on to AVI export and stays in progress until its callback; H264 output
                    // finishes here.
                    if (!bError)
                    {
                        if (progressVal == 100)
                        {
                            SetProgressbarVal(progressVal);
                            SetLabelTxt(ksProgress + progressVal + ksPercent);
                            switch (mRecordingVideoCodec)
                            {
                                case PelneMex.CommonLib.VideoCodec.ACC:
                                    StartExpToAvi();
                                    break;
                                case PelneMex.CommonLib.VideoCodec.H264:
                                    SetDestFilenameOnLinkLabel();
                                    if (CompleteHandler != null)
                                    {
                                        CompleteHandler(msDestFilePath);
                                    }
                                    //if using MP4 the process is completed here
                                    mbConversionInProgress = false;
                                    break;
                                default:
                                    break;
                            }

                        }
                    }
                    else
                    {
                        SetLabelTxt(ksErrorOccuredDuringConversion);
                        mbConversionInProgress = false;
                    }
                }

            }
            catch (Exception ex)
            {
                this.handleError(ex);
            }
        }
 
        private void handleError(Exception ex)
        {
        }

        /// <summary>
        /// Opens the link data, which is the quoted destination path, through the shell and also
        /// shows it as the tooltip; failures are passed to handleError.
        /// </summary>
        private void lnkLblOutputFile_LinkClicked_1(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                string sLink = e.Link.LinkData.ToString();
                tltipLink.SetToolTip(lnkLblOutputFile, sLink);
                if (sLink.ToString() != null)
                    if (sLink.ToString().Length > 0)
                        Process.Start(sLink);
            }
            catch (Exception ex)
            { handleError(ex); }
        }

        /// <summary>
        /// Exceptions from the COM Cancel call are passed to handleError, so StopCombiningMPEG4ACC
        /// continues past this step.
        /// </summary>
        public void StopExpToAvi()
        {
            try
            {
                moACCAVI.Cancel();
            }
            catch (Exception ex)
            {
                this.handleError(ex);
            }
        }

        delegate void StartExpToAviDelegate();
        /// <summary>
        /// Starts AVI export of the combined file, marshalled to the UI thread because the worker
        /// calls it. The source is the destination path without quotes, and the target replaces
        /// .mp4 with .avi, so "C:\v\out.mp4" gives C:\v\out.avi. CallbackRate is set before
        /// ExportFile, and export failures show a message box.
        /// </summary>
        public void StartExpToAvi()
        {
            if (this.InvokeRequired)
            {
                this.Invoke(new StartExpToAviDelegate(StartExpToAvi));
            }
            else
            {
                SetLabelTxt("Exporting to AVI, please wait..");
                SetProgressbarVal(0);
                this.moACCAVI.CallbackRate = 1;

                char[] charsToTrim = { '"' };
                string sourceAccFile = msDestFilePath.Trim(charsToTrim);
                string destinationAvi = msDestFilePath.Replace(@".mp4", @".avi");
                destinationAvi = destinationAvi.Trim(charsToTrim);
                try
                {
                    this.moACCAVI.ExportFile(sourceAccFile, destinationAvi);
                }
                catch (Exception ex)
                {
                    System.Windows.Forms.MessageBox.Show(ex.Message, "Error:StartExpAvi");
                }
            }
        }

        /// <summary>
        /// Exporter callback: maps Msg to status text and the progress bar, and clears
        /// mbConversionInProgress on completion, error, cancel or an unknown code.
        /// </summary>
        private void moACCAVI_ProcessEvent(short Msg, int Data1, int Data2)
        {
            try
            {
                int iPercent;
                switch (Msg)
                {
                    case (short)VelnerioVidConvertStatusMessages.ExpectingMsg:
                        mbConversionInProgress = true;
                        SetLabelTxt("Exporting combined clip to AVI Started");
                        break;
                    case (short)VelnerioVidConvertStatusMessages.Processed:
                        if (Data2 != 0)
                        {
                            // Integer percent of Data1 over Data2: 37 of 150 gives 3700/150 = 24.
                            // A zero Data2 is skipped to avoid division by zero.
                            iPercent = ((Data1 * 100) / Data2);
                            SetProgressbarVal(iPercent);
                            mbConversionInProgress = true;
                            SetLabelTxt("Exporting combined clip to AVI - Processed "+ iPercent + ksPercent);
                        }
                        break;
                    // OnProcessComplete receives the quoted combined path before msDestFilePath
                    // switches to the AVI name, so the link then shows and opens the AVI path.
                    case (short)VelnerioVidConvertStatusMessages.Completed:
                        SetProgressbarVal(100);
                        string aviFileName = msDestFilePath.Replace(@".mp4", @".avi");
                        if (CompleteHandler != null)
                        {
                            CompleteHandler(msDestFilePath);
                        }
                        msDestFilePath = aviFileName;
                        SetDestFilenameOnLinkLabel();
                        mbConversionInProgress = false;
                        SetLabelTxt("Export to AVI Completed..100%");
                        break;
                    case (short)VelnerioVidConvertStatusMessages.ErrorOccured:
                        mbConversionInProgress = false;
                        SetLabelTxt("Error occured while exporting to AVI");
                        break;
                    case (short)VelnerioVidConvertStatusMessages.Cancelled:
                        mbConversionInProgress = false;
                        SetLabelTxt("Export to AVI cancelled");
                        break;
                    default:
                        mbConversionInProgress = false;
                        SetLabelTxt("Error occured while exporting to AVI: #" + Msg.ToString());
                        break;
                }
            }
            catch (Exception ex)
            {
                this.handleError(ex);
            }
        }

    }
}
