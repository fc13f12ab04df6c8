/*
 * Static helpers for a Windows Forms program: splitting strings, showing message boxes, and
 * appending exception or debug text to size-capped log files under the machine-wide application
 * data folder, plus enums for viewers, buttons, player modes, PTZ and playback. Each log writer
 * builds a logs folder path, creates it if missing, and rotates the file to an "_old" copy once it
 * passes 2,000,000 bytes. It then appends a timestamped entry followed by a "*****" separator
 * line. The two debug-info overloads differ only in how they compute the folder before handing off
 * to one private writer. With DEBUG defined, the Debug.WriteLine calls in this file are compiled
 * in.
 */
#define DEBUG
using System;
using System.Windows;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;

namespace Mivibex.Lib
{
    public class CommonLib
    {
        /// <summary>
        /// Ends with a backslash so that the product name appended below becomes a subfolder; both
        /// paths are computed once, when the type is first used.
        /// </summary>
        internal static String AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\MiviBex\\";
        /// <summary>
        /// No separator is added after the product name, so this is a folder beside MiviBex's own
        /// files, e.g. "...\MiviBex\Viewer", and later paths append "/logs".
        /// </summary>
        internal static String AppStartupPath = AppDataPath + Application.ProductName;

        public CommonLib()
        { }

        /// <summary>
        /// Each character of delimStr is a separate delimiter, not one whole token, and empty
        /// pieces are kept: splitString("a,;b", ",;") gives {"a", "", "b"}. An empty delimStr
        /// yields an empty char array, and Split then splits on whitespace instead. A null argument
        /// throws.
        /// </summary>
        public static string[] splitString(string parentString, string delimStr)
        {
            String[] arrString = null;
 
            char[] delimiter = delimStr.ToCharArray();
            arrString = parentString.Split(delimiter);

            return arrString;
        }

        /// <summary>
        /// Returns DialogResult.Yes or DialogResult.No for the caller to compare.
        /// </summary>
        public static System.Windows.Forms.DialogResult showYNQueryMessageBox(string caption, string message)
        {
            return System.Windows.Forms.MessageBox.Show(message, caption,
                   System.Windows.Forms.MessageBoxButtons.YesNo,
                   System.Windows.Forms.MessageBoxIcon.Question);
        }

        /// <summary>
        /// Closing this dialog without choosing a button returns DialogResult.Cancel, the same as
        /// pressing Cancel.
        /// </summary>
        public static System.Windows.Forms.DialogResult showYNCQueryMessageBox(string caption, string message)
        {
            return System.Windows.Forms.MessageBox.Show(message, caption,
                   System.Windows.Forms.MessageBoxButtons.YesNoCancel,
                   System.Windows.Forms.MessageBoxIcon.Question);
        }
        /// <summary>
        /// A null message shows nothing, but an empty string still shows an empty box.
        /// </summary>
        public static void showInfo(string caption, string message)
        {
            if (message != null)
            {
                System.Windows.Forms.MessageBox.Show(message, caption,
                                           System.Windows.Forms.MessageBoxButtons.OK,
                                           System.Windows.Forms.MessageBoxIcon.Information);
            }
        }

        public static void showError(string caption, string message)
        {
            if (message != null)
            {
                System.Windows.Forms.MessageBox.Show(message, caption,
                                System.Windows.Forms.MessageBoxButtons.OK,
                                System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// functionName is joined to ex.Source with no separator, so callers add their own; source,
        /// message and stack trace then go on separate lines. A null exception shows nothing.
        /// </summary>
        public static void showError(string caption, string functionName, Exception ex)
        {
            if (ex != null)
            {
                System.Windows.Forms.MessageBox.Show(functionName + ex.Source + "\n" + ex.Message + "\n" + ex.StackTrace, caption,
                                System.Windows.Forms.MessageBoxButtons.OK,
                                System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Writes to &lt;path&gt;/logs/&lt;appName&gt;Log.log. A null exception creates no folder
        /// or file. Every I/O failure is swallowed here, so logging never throws to the caller.
        /// </summary>
        public static void logError(String appName, String path, String functionName, Exception ex)
        {
            StreamWriter debugLog = null;

            try
            {
                if (ex != null)
                {
                    Debug.WriteLine(ex.ToString());

                    if (Directory.Exists(path + "/logs").Equals(false))
                    {
                        Directory.CreateDirectory(path + "/logs");
                    }

                    FileInfo errorLog = new FileInfo(path + "/logs/" + appName + "Log.log");
                    // Exists is tested first because reading Length on a missing file throws.
                    if (errorLog.Exists.Equals(true) && errorLog.Length > 2000000)
                    {
                        // Copy with overwrite then delete keeps at most one earlier generation: a
                        // third rollover replaces the previous _old file. The entry below then
                        // starts a fresh log.
                        File.Copy(errorLog.FullName, path + "/logs/" + appName + "Log_old.log", true);
                        File.Delete(errorLog.FullName);
                    }

                    String errorMsg = functionName + ": " + ex.ToString();

                    // Opening in append mode creates the file if it does not exist yet.
                    debugLog = new StreamWriter(errorLog.FullName, true);
                    debugLog.WriteLine(DateTime.Now + "-" + errorMsg);
                    debugLog.WriteLine("*****");

                    debugLog.Close();
                }
            }
            catch
            {
                // Only closes a writer that was actually opened before the failure.
                if (debugLog != null) debugLog.Close();
            }
        }

        /// <summary>
        /// Same steps as the overload above, with the folder fixed to AppStartupPath.
        /// </summary>
        public static void logError(String appName, String functionName, Exception ex)
        {
            StreamWriter debugLog = null;

            try {
                if (ex != null)
                {
                    Debug.WriteLine(ex.ToString());

                    if (Directory.Exists(AppStartupPath + "/logs").Equals(false))
                    {
                        Directory.CreateDirectory(AppStartupPath + "/logs");
                    }

                    FileInfo errorLog = new FileInfo(AppStartupPath + "/logs/" + appName + "Log.log");
                    if (errorLog.Exists.Equals(true) && errorLog.Length > 2000000)
                    {
                        File.Copy(errorLog.FullName, AppStartupPath + "/logs/" + appName + "Log_old.log", true);
                        File.Delete(errorLog.FullName);
                    }

                    String errorMsg = functionName + ": " + ex.ToString();

                    debugLog = new StreamWriter(errorLog.FullName, true);
                    debugLog.WriteLine(DateTime.Now + "-" + errorMsg);
                    debugLog.WriteLine("*****");

                    debugLog.Close();
                } 
            }
            catch 
            {
                if (debugLog != null) debugLog.Close();
            }
        }
        /// <summary>
        /// The folder is created before the empty-info check and outside any try, so it exists even
        /// when nothing is logged, and a directory error reaches the caller.
        /// </summary>
        public static void logDebugInfo(String appName, String functionName, String info)
        {
            String path = AppStartupPath + "/logs";

            if (Directory.Exists(path).Equals(false))
            {
                Directory.CreateDirectory(path);
            }

            // The trailing slash is needed because _logDebugInfo joins path and file name
            // directly.
            path = path + "/";

            _logDebugInfo(appName, path, functionName, info);
        }

        /// <summary>
        /// Here path is a folder name relative to AppDataPath, not a full path: "Viewer" gives
        /// AppDataPath + "/Viewer/logs/".
        /// </summary>
        public static void logDebugInfo(String appName, String path, String functionName, String info)
        {
            String homePath = AppDataPath + "/" + path + "/logs";
            if (Directory.Exists(homePath).Equals(false))
            {
                Directory.CreateDirectory(homePath);
            }

            path = homePath + "/";

            _logDebugInfo(appName, path, functionName, info);
        }

        /// <summary>
        /// Expects path to end in a separator; writes &lt;appName&gt;DebugInfo.log with the same
        /// 2,000,000-byte rollover as the error logs, and skips null or empty info.
        /// </summary>
        private static void _logDebugInfo(String appName, String path, String functionName, String info)
        {
            StreamWriter debugLog = null;

            try
            {
                if ((String.IsNullOrEmpty(info)).Equals(false))
                {
                    FileInfo statsLog = new FileInfo(path + appName + "DebugInfo.log");
                    if (statsLog.Exists.Equals(true) && statsLog.Length > 2000000)
                    {
                        File.Copy(statsLog.FullName, path + appName + "DebugInfo_old.log", true);
                        File.Delete(statsLog.FullName);
                    }

                    String statsInfo = functionName + ": " + info;

                    debugLog = new StreamWriter(statsLog.FullName, true);
                    debugLog.WriteLine(DateTime.Now + "-" + statsInfo);
                    debugLog.WriteLine("*****");

                    debugLog.Close();
                }
            }
            catch
            {
                if (debugLog != null) debugLog.Close();
            }
        }

        /// <summary>
        /// Numbering starts at 1, so default(VideoViewer), which is 0, matches no member.
        /// </summary>
        public enum VideoViewer : int
        {
            MivibexLive            = 0x01,
            MivibexPlayback        = 0x02,
            WebBrowser              = 0x03,
            BelmeTraViewer           = 0x04
        };

        /// <summary>
        /// Consecutive values from 0 to 8, so default(BtnType) is Live.
        /// </summary>
        public enum BtnType : int
        {
            Live                    = 0x00,
            Synchronize             = 0x01,
            Panic                   = 0x02,
            CameraControl           = 0x03,
            InstantPlayback         = 0x04,
            Fisheye                 = 0x05,
            Snapshot                = 0x06,
            FullScreen              = 0x07,
            Print                   = 0x08
        }

        /// <summary>
        /// Starts at 1 like VideoViewer, so an uninitialised PlayerMode is 0 and names no mode.
        /// </summary>
        public enum PlayerMode : int
        {
            Live                    = 0x01,
            FromFile                = 0x02,
            RecVideo                = 0x03,
        }

        /// <summary>
        /// None is 0, so an unset value means no PTZ.
        /// </summary>
        public enum EPtzType : int
        {
            None                    = 0x00,
            Optical                 = 0x01, 
            Digital                 = 0x02,
        }

        /// <summary>
        /// Starts at 1, so 0 is not a valid codec.
        /// </summary>
        public enum VideoCodec : int
        {
            MJPEG                   = 0x01,
		    MPEG                    = 0x02,	
		    ACC                     = 0x03,
		    H264                    = 0x04
        }

        public enum PtzCmd : int
        {
            /// <summary>
            /// None is -1, so default(PtzCmd) is MoveLeft, not None; an unset field must be set to
            /// None explicitly.
            /// </summary>
            None                    = -1,
            MoveLeft                = 0x00,
	        MoveRight               = 0x01,
	        MoveUp                  = 0x02,
	        MoveDown                = 0x03,
	        ZoomIn                  = 0x04,
	        ZoomOut                 = 0x05,
            ZoomOut100              = 0x06,
            StopMoving              = 0x07,
        };
        
        public enum PlaybackCmd : int
        {
            /// <summary>
            /// As with PtzCmd, default(PlaybackCmd) is Search rather than None.
            /// </summary>
            None                    = -1,
	        Search                  = 0,
	        Play                    = 1,
	        Pause                   = 2,
	        StopPB                  = 3,
	        FastFwd                 = 4,
	        Rewind                  = 5,
            PlayReverse             = 6,
        };

        public enum PlaybackSpeed : int
        {
            /// <summary>
            /// Each value is one less than its multiplier: Speed3x is 2 and Speed4x is 3, with slow
            /// below normal at -1.
            /// </summary>
            SpeedSlow               = -1,
	        SpeedNormal             = 0, 
	        Speed2x                 = 1, 
	        Speed3x                 = 2, 
	        Speed4x                 = 3
        }
    }
}
