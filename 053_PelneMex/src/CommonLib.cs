using System;
using System.Windows.Forms;

namespace PelneMex
{
    /// <summary>
    /// The common library for Video Explorer
    /// </summary>
    public class CommonLib
    {
        /// <summary>
        /// All logs go under the shared CommonApplicationData folder, so every Windows user on the
        /// machine writes to the same log files. The trailing backslash lets AppStartupPath append
        /// the product name directly.
        /// </summary>
        internal static string AppDataPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\Northwind Systems\";
        /// <summary>
        /// Application.ProductName comes from the entry assembly, so each host program gets its own
        /// folder under AppDataPath.
        /// </summary>
        internal static string AppStartupPath = AppDataPath + Application.ProductName;

        /// <summary>
        /// A single static shared by the whole process. Calling Encrypted changes the prefix for
        /// every later caller, and nothing here guards against concurrent changes.
        /// </summary>
        private static string ProtocolPre = "http://";

        /// <summary>
        /// Encrypted protocol
        /// </summary>
        public static void Encrypted(bool isEncrypted)
        {
            if (isEncrypted.Equals(true))
            {
                ProtocolPre = "https://";
            }
            else
            {
                ProtocolPre = "http://";
            }
        }


        /// <summary>
        /// Gets Protocol Prefix.
        /// </summary>
        public static string ProtocolPrefix
        {
            get { return ProtocolPre; }
        }


        /// <summary>
        /// Enumeration of video viewers that Video Explorer can use.
        /// </summary>
        public enum VideoViewer : int
        {
            MivibexLive = 1,
            MivibexPlayback = 2,
            WebBrowser = 3,
            BelmeTraViewer = 4
        }

        /// <summary>
        /// Because our custom web service is not defined as an enmeration type. 
        /// I create CameraControlService.enPlayerMode to corespond the server side enmeration type: enPlayerMode.
        /// </summary>
        public enum PlayerMode : int
        {
            Live = 1,       //Live event
            FromFile = 2,   //From file on server - the other attributes define the file and the playback
            RecVideo = 3,
            FromPlaylist = 4
        };

        ///// <summary>
        ///// Because our custom web service is not defined as an enmeration type. 
        ///// I create CameraControlService.enPlaybackSpeed to corespond the server side enmeration type: enPlaybackSpeeds.
        ///// </summary>
        public enum PlaybackSpeed : int
        {
            SpeedSlow = -1,  //SpeedDown to 1/4
            SpeedNormal = 0, //Normal speed
            Speed2x = 1,     //Double speed
            Speed3x = 2,     //Triple speed
            Speed4x = 3,     //Quadruple speed
        };

        /// <summary>
        /// Because our custom web service is not defined as an enmeration type. 
        /// I create CameraControlService.enPlaybackCmd to corespond the server side enmeration type: enPlaybackCmd.
        /// </summary>
        public enum PlaybackCmd : int
        {
            None = -1,     //No Operation, for IDL only
            Search = 0,    //Search the video portion
            Play = 1,      //Play the video
            Pause = 2,     //Pause the video playback but do not close the file.
            StopPB = 3,    //Stop the playback, close the file, and dispose the resources
            FastFwd = 4,   //Fast Foward the playback.
            Rewind = 5,    //Rewind the playback
            PlayReverse = 6 //Play backward
        };

        /// <summary>
        /// Because our custom web service is not defined as an enmeration type. 
        /// I create CameraControlService.enMfxZmCmd to corespond the server side enmeration type: enMfxZmCmd.
        /// </summary>
        public enum PtzCmd : int
        {
            None = -1,           //No Operation.
            MoveLeft = 0,        //Pan Left
            MoveRight = 1,        //Pan Right
            MoveUp = 2,        //Tilt Up
            MoveDown = 3,        //Tile Down
            ZoomIn = 4,        //Zoom In
            ZoomOut = 5,     //Zoom Out
            ZoomOut100 = 6,     //Zoom Out w/ Reset
            StopMoving = 7,  //Cancel PTZ
        };

        /// <summary>
        /// Because our custom web service is not defined as an enmeration type. 
        /// I create CameraControlService.VideoCodec to corespond the server side enmeration type: enMediaType.
        /// </summary>
        public enum VideoCodec : int
        {
            MJPEG = 1,	//MJPEG
            MPEG = 2,  //MPEG-4  ver1
            ACC = 3,  //ACC
            H264 = 4,  //H.264           
            FlashVideo = 5
        };

        /// <summary>
        /// Because our custom web service is not defined as an enmeration type.
        /// I create CameraControlService.enPtzType corresponding the server side enmeration type: enPtzType.
        /// </summary>
        public enum EPtzType : int
        {
            None = 0, //No support of PTZ    
            Optical = 1,  //Optical PTZ
            Digital = 2, //Digital PTZ
        };

        /// <summary>
        /// This is used toolbar buttons.  Generally used to call ButtonChangeEnableState
        /// </summary>
        public enum BtnType : int
        {
            Live = 0,
            Synchronize = 1,
            Panic = 2,
            CameraControl = 3,
            InstantPlayback = 4,
            Fisheye = 5,
            Snapshot = 6,
            FullScreen = 7,
            Print = 8,
            PTZ_DIRECTIONPAD_AUTO = 9,
            PTZ_DIRECTIONPAD_PRESETS = 10,
            PTZ_DIRECTIONPAD_APERTURE = 11
        }

        /// <summary>
        /// Splits the input string at a certain letter
        /// </summary>
        /// <param name="parentString">the string to split</param>
        /// <param name="delimStr">the letter that defines where the string splits</param>
        /// <returns>an array of split strings</returns>
        public static string[] splitString(string parentString, string delimStr)
        {
            string[] stringArray = null;
            char[] delimiter = delimStr.ToCharArray();
            stringArray = parentString.Split(delimiter);
            return stringArray;
        }


        /// <summary>
        /// Shows a question dialog with Yes and No buttons.
        /// </summary>
        /// <param name="caption">the caption string for the query message box</param>
        /// <param name="message">the query string</param>
        /// <returns>Yes or No</returns>
        public static DialogResult showYNQueryMessageBox(string caption, string message)
        {
            return MessageBox.Show(message, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
        }


        /// <summary>
        /// Shows a question dialog with Yes, No and Cancel buttons.
        /// </summary>
        /// <param name="caption">the caption string for the query message box</param>
        /// <param name="message">the query string</param>
        /// <returns>Yes, No or Cancel</returns>
        public static DialogResult showYNCQueryMessageBox(string caption, string message)
        {
            return MessageBox.Show(message, caption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
        }

        /// <summary>
        /// Shows a dialog with a specific informational message with an OK button.
        /// </summary>
        /// <param name="caption">The caption for the dialog box.</param>
        /// <param name="message">The message for the dialog box</param>
        public static void showInfo(string caption, string message)
        {
            // A null message shows no dialog at all, while a null caption still shows the box with
            // an empty title.
            if (null != message)
            {
                MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Show a message box to user
        /// <para>When certain exception(s) occur(s) in UI, it will call this function.</para>
        /// </summary>
        /// <param name="caption">the caption string for the message box</param>
        /// <param name="message">the message</param>
        public static void showError(string caption, string message)
        {
            if (null != message)
            {
                MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Show a message box to user
        /// <para>When certain exception(s) occur(s) in UI, it will call this function.</para>
        /// </summary>
        /// <param name="caption">the caption string for the message box</param>
        /// <param name="functionName">the function name to show</param>
        /// <param name="ex">the exception to show</param>
        public static void showError(string caption, string functionName, Exception ex)
        {
            // The text is functionName joined directly to ex.Source with no separator between
            // them, then the message and the stack trace on their own lines.
            if (null != ex)
            {
                MessageBox.Show(functionName + ex.Source + "\n" + ex.Message + "\n" + ex.StackTrace,
                                caption,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Save error information to Log file.
        /// <para>When certain exception(s) occur(s) in UI, it will call this function.</para>
        /// </summary>
        /// <param name="appName">the application name to log</param>
        /// <param name="path">the path of the log file will be stored</param>
        /// <param name="functionName">the function name to log</param>
        /// <param name="ex">the exception to log</param>
        public static void logError(string appName, string path, string functionName, Exception ex)
        {
            System.IO.StreamWriter sw = null;

            try
            {
                if (null != ex)
                {
                    System.Diagnostics.Debug.WriteLine(ex.ToString());
                    // Convert.ToString of a string literal returns the same text. The mixed "/"
                    // here and "\" in AppDataPath still resolve as one path on Windows.
                    string direct = path + Convert.ToString("/logs");
                    if (false == System.IO.Directory.Exists(direct))
                    {
                        System.IO.Directory.CreateDirectory(direct);
                    }
                    direct = direct + Convert.ToString("/");
                    _logError(appName, direct, functionName, ex.ToString());
                }
            }
            catch
            {
                if (null != sw) sw.Close();
            }
        }


        /// <summary>
        /// Save error information to Log file.
        /// <para>When certain exception(s) occur(s) in UI, it will call this function.</para>
        /// </summary>
        /// <param name="appName">the application name to log</param>
        /// <param name="functionName">the function name to log</param>
        /// <param name="ex">the exception to log</param>
        public static void logError(string appName, string functionName, Exception ex)
        {
            System.IO.StreamWriter sw = null;

            try
            {
                if (null != ex)
                {
                    System.Diagnostics.Debug.WriteLine(ex.ToString());
                    string direct = AppStartupPath + Convert.ToString("/logs");
                    if (false == System.IO.Directory.Exists(direct))
                    {
                        System.IO.Directory.CreateDirectory(direct);
                    }
                    direct = direct + Convert.ToString("/");
                    _logError(appName, direct, functionName, ex.ToString());
                }
            }
            catch
            {
                if (null != sw) sw.Close();
            }
        }


        //log message only
        /// <summary>
        /// Save error information to Log file.
        /// <para>When things are misbehaving, it will call this function.</para>
        /// </summary>
        /// <param name="appName">the application name to log</param>
        /// <param name="functionName">the function name to log</param>
        /// <param name="Message">the message to log</param>
        public static void logError(string appName, string functionName, string Message)
        {
            System.IO.StreamWriter sw = null;

            try
            {
                if ((null != Message) && (Message != ""))
                {
                    System.Diagnostics.Debug.WriteLine(Message);
                    string direct = AppStartupPath + Convert.ToString("/logs");
                    if (false == System.IO.Directory.Exists(direct))
                    {
                        System.IO.Directory.CreateDirectory(direct);
                    }
                    direct = direct + Convert.ToString("/");
                    _logError(appName, direct, functionName, Message);
                }
            }
            catch
            {
                if (null != sw) sw.Close();
            }
        }


        /// <summary>
        /// Writes one entry to "&lt;path&gt;&lt;appName&gt;Log.log" and returns without writing
        /// when info is null or empty. path must already end in a separator because it is joined by
        /// plain concatenation. Any exception is swallowed, so a failed write is silent to the
        /// caller.
        /// </summary>
        private static void _logError(
            string appName,
            string path,
            string functionName,
            string info)
        {
            System.IO.StreamWriter sw = null;

            try
            {
                bool isEmpty = String.IsNullOrEmpty(info);
                if (false == isEmpty)
                {
                    System.IO.FileInfo logInfo = new System.IO.FileInfo(path + appName + "Log.log");
                    bool isExist = logInfo.Exists;
                    if (true == isExist)
                    {
                        // Rotation happens before the append, so the entry that crosses the limit
                        // still goes into the current file. The file is then rotated on the next
                        // call. The limit is 2,000,000 bytes, not 2 MiB (2,097,152).
                        if (logInfo.Length > 2000000) //2M limit
                        {
                            // The copy overwrites any earlier _old file, so at most one older
                            // generation is kept. Copy then Delete means that if Delete fails, the
                            // catch ends the call and this entry is lost while the full file
                            // remains.
                            System.IO.File.Copy(logInfo.FullName, path + appName + "Log_old.log", true);
                            System.IO.File.Delete(logInfo.FullName);
                        }
                    }
                    string logString = functionName + ": " + info;
                    // Passing true appends, and the file is created when it is missing, including
                    // right after rotation deleted it.
                    sw = new System.IO.StreamWriter(logInfo.FullName, true);
                    // Each entry is written as "<DateTime.Now>-<functionName>: <info>" in the
                    // local time format of the current culture, followed by a line of five
                    // asterisks as the entry separator.
                    sw.WriteLine("{0}-{1}", DateTime.Now, logString);
                    sw.WriteLine("*****");
                    sw.Close();
                }
            }
            catch
            {
                if (null != sw) sw.Close();
            }
        }

        /// <summary>
        /// LogDebugInfomation to Log file.
        /// </summary>
        /// <param name="IsLogInfo">whether to log the message</param>
        /// <param name="appName">the application name to log</param>
        /// <param name="functionName">the function name to log</param>
        /// <param name="info">the message to log</param>
        public static void logDebugInfo(bool IsLogInfo, string appName, string functionName, string info)
        {

            if (false != IsLogInfo)
            {
                string direct = AppStartupPath + "/logs";
                if (false == System.IO.Directory.Exists(direct))
                {
                    System.IO.Directory.CreateDirectory(direct);
                }
                direct = direct + "/";
                _logDebugInfo(appName, direct, functionName, info);

            }
        }

        /// <summary>
        /// LogDebugInfomation to Log file.
        /// </summary>
        /// <param name="IsLogInfo">whether to log the message</param>
        /// <param name="appName">the application name to log</param>
        /// <param name="path">the path to store the log in</param>
        /// <param name="functionName">the function name to log</param>
        /// <param name="info">the message to log</param>
        public static void logDebugInfo(bool IsLogInfo, string appName, string path, string functionName, string info)
        {

            if (false != IsLogInfo)
            {
                string direct = AppDataPath + "/" + path + "/logs";
                if (false == System.IO.Directory.Exists(direct))
                {
                    System.IO.Directory.CreateDirectory(direct);
                }
                direct = direct + "/";
                _logDebugInfo(appName, direct, functionName, info);

            }
        }

        /// <summary>
        /// LogDebugInfomation to Log file.
        /// </summary>
        /// <param name="appName">the application name to log</param>
        /// <param name="functionName">the function name to log</param>
        /// <param name="info">the message to log</param>
        public static void logDebugInfo(string appName, string functionName, string info)
        {
            string direct = AppStartupPath + Convert.ToString("/logs");
            if (false == System.IO.Directory.Exists(direct))
            {
                System.IO.Directory.CreateDirectory(direct);
            }
            direct = direct + Convert.ToString("/");
            _logDebugInfo(appName, direct, functionName, info);

        }

        /// <summary>
        /// LogDebugInfomation to Log file.
        /// </summary>
        /// <param name="appName">the application name to log</param>
        /// <param name="path">the path to store the log in</param>
        /// <param name="functionName">the function name to log</param>
        /// <param name="info">the message to log</param>
        public static void logDebugInfo(string appName, string path, string functionName, string info)
        {
            string direct = AppDataPath + "/" + path + Convert.ToString("/logs");
            if (false == System.IO.Directory.Exists(direct))
            {
                System.IO.Directory.CreateDirectory(direct);
            }
            direct = direct + Convert.ToString("/");
            _logDebugInfo(appName, direct, functionName, info);

        }

        /// <summary>
        /// Mirrors _logError but writes to "&lt;path&gt;&lt;appName&gt;DebugInfo.log" and rotates
        /// to "&lt;appName&gt;DebugInfo_old.log". It follows the same 2,000,000-byte rule and also
        /// swallows every exception.
        /// </summary>
        private static void _logDebugInfo(
            string appName,
            string path,
            string functionName,
            string info)
        {

            System.IO.StreamWriter sw = null;

            try
            {
                bool isEmpty = String.IsNullOrEmpty(info);
                if (false == isEmpty)
                {
                    System.IO.FileInfo logInfo = new System.IO.FileInfo(path + appName + "DebugInfo.log");

                    bool isExist = logInfo.Exists;

                    if (true == isExist)
                    {
                        // The size is read once when the FileInfo is created above. Two threads
                        // logging at the same time can both pass this check, and nothing here
                        // serialises writers.
                        if (logInfo.Length > 2000000) //2M limit
                        {
                            System.IO.File.Copy(logInfo.FullName, path + appName + "DebugInfo_old.log", true);
                            System.IO.File.Delete(logInfo.FullName);
                        }
                    }

                    string logString = functionName + ": " + info;
                    sw = new System.IO.StreamWriter(logInfo.FullName, true);
                    sw.WriteLine("{0}-{1}", DateTime.Now, logString);
                    sw.WriteLine("*****");
                    sw.Close();
                }
            }
            catch
            {
                if (null != sw) sw.Close();
            }
        }
    }
}
