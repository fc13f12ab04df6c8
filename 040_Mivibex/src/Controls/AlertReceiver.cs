using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Media;
using System.Threading;
using System.Runtime.InteropServices;
using System.IO;
using System.Net;
using Mivibex.Lib;
using PelneMex;


namespace Mivibex.Controls
{
    /// <summary>
    /// <para>
    ///							The AlertReceiver Class
    /// </para>
	/// <para>
	///	              The Mivibex.Controls.AlertReceiver class provides methods for receiving alert 
	///	              messages sent from 22Zerver to the MilestoneSystem application
	/// </para>
	/// <para>
	///	              The AlertReceiver collects and parses alerts sent from 22Zerver.
	///	              The alerts coming in from 22Zerver are metadata streams.
	///	              The Message Protocol Fields are having a boundary, Message Id, Content-Type, 
	///               Cameras selected, xml content and bytes.
	/// </para>
	/// <para>
	///	              The methods are startAlerts, stopAlerts, startPolling and stopPolling.
	/// </para>
	/// <para>
	///	              The 22Zerver sends the response for the http GET in the following form: -
	/// </para>
	/// <para>             
	///              --theboundary
	///              Content-Type: text/xml
	///              Alerts: 1,2,4
	///              
	///              <22MS ALARM><ALARM="CAMMD">1,2,12345,dd/mm/yyyy hh:mm:ss,Motion detected on Camera
	///                          </ALARM>
	///              </22MS ALARM>
	/// </para>
	/// <para> Example of Messaging format: -
	/// </para>
	/// <para>       --theboundary
	/// </para>
	/// <para>      Content-Type: text/xml
	/// </para>
	/// <para>      Alerts: 1,2,4
	/// </para>
	/// <para>
	///      <22MS ALARM><ALARM="VZMD">1,2,dd/mm/yyyy hh:mm:ss,R1:P1=0/R1:P2=155/R1:P3=172/
	///                  R2:P2=0/R2:P2=156:R2:P3:172/R3:P1=20/R3:P2=20/R3:P3=136</ALARM>
	///      </22MS ALARM></para>
    ///      
    /// </summary>
    public class AlertReceiver
    {
        #region Private Fields
            private string strNvrIP;
            private short[] siCamIndexArr;

            private string strUserName;
            private string strPassword;
            private bool mNvrDown = false;
            private bool bTestAlert = false;

            private string strPROTOCOL = CommonLib.ProtocolPrefix;

            private bool bGettingAlert = false;
            private int iPicWidth = 184;
            private int iPicHeight = 120;
            private bool bAllCameras = false;

            private const string ModuleName = "AlertRxControl";

            //For Slave V-Zerver
            private HttpWebRequest AlertReq = null;
            private Thread mCollecting_NvrAlertsThread = null;
            // pVZ Polling Member Variables ------------------------------
            private Thread mPolling_NvrThread = null;
            private HttpWebRequest PollReq = null;

            private bool bPollingNvr = false;
            private int miPollInterval = 60000; // 60 Seconds
            private System.Timers.Timer TimerVZPoll = new System.Timers.Timer();
            // pVZ Polling Member Variables ------------------------------

            // Date/Time Params
            #region const int YEAR = 0;
                /// <summary>
                /// YEAR Parameter
                /// </summary>
                const int YEAR = 0;
            #endregion
            #region const int MONTH = 1;
                /// <summary>
                /// MONTH Parameter
                /// </summary>
                const int MONTH = 1;
            #endregion
            #region const int DAY = 2;
                /// <summary>
                /// DAY Parameter
                /// </summary>
                const int DAY = 2;
            #endregion
            #region const int HOUR = 3;
                /// <summary>
                /// HOUR Parameter
                /// </summary>
                const int HOUR = 3;
            #endregion
            #region const int MIN = 4;
                 /// <summary>
                /// MIN Parameter
                /// </summary>
                const int MIN = 4;
            #endregion
            #region const int SEC = 5;
                /// <summary>
                /// SEC Parameter
                /// </summary>
                const int SEC = 5;
            #endregion

            // Delimeters
            #region const string GETCAM_CAMIDCHAR = "-";
                /// <summary>
                /// GETCAM_CAMIDCHAR Parameter
                /// </summary>
                /// <remarks>
                /// This is a "-" seperator used to seperate NVR Id and Cam Index
                /// </remarks>
                const string GETCAM_CAMIDCHAR = "-";
            #endregion
            #region const string SEMICOLON = ";";
                /// <summary>
                /// SEMICOLON Parameter
                /// </summary>
                const string SEMICOLON = ";";
            #endregion
            #region const string COMMA = ",";
                /// <summary>
                /// COMMA Parameter
                /// </summary>
                const string COMMA = ",";
            #endregion
            #region const string COLON = ":";
                /// <summary>
                /// COLON Parameter
                /// </summary>
                const string COLON = ":";
            #endregion

            // Param Length
            #region const int CAMMD_PARAMLEN = 3;
                 /// <summary>
                /// CAMMD_PARAMLEN Parameter
                /// </summary>
                const int CAMMD_PARAMLEN = 3;
            #endregion
            #region const int VZMD_PARAMLEN = 7;
                /// <summary>
                /// VZMD_PARAMLEN Parameter
                /// </summary>
                const int VZMD_PARAMLEN = 7;
            #endregion
            #region const int PANIC_PARAMLEN = 4;
                 /// <summary>
                /// PANIC_PARAMLEN Parameter
                /// </summary>
                const int PANIC_PARAMLEN = 4;
            #endregion
            #region const int VIZONX_PARAMLEN = 11;
                /// <summary>
                /// VIZONX_PARAMLEN Parameter
                /// </summary>
                const int VIZONX_PARAMLEN = 11;
            #endregion
            #region const int OV_PARAMLEN = 3;
                /// <summary>
                /// OV_PARAMLEN Parameter
                /// </summary>
                const int OV_PARAMLEN = 3;
            #endregion
            #region const int ACOUSTIC_PARAMLEN = 4;
                /// <summary>
                /// ACOUSTIC_PARAMLEN Parameter
                /// </summary>
                const int ACOUSTIC_PARAMLEN = 4;
            #endregion
            #region const int VIDEOLOSS_PARAMLEN = 4;
                /// <summary>
                /// VIDEOLOSS_PARAMLEN Parameter
                /// </summary>
                const int VIDEOLOSS_PARAMLEN = 4;
            #endregion

            // Array Index Constants
            #region const int CAMINDEX = 0;
                /// <summary>
                /// CAMINDEX Parameter
                /// </summary>
                const int CAMINDEX = 0;
            #endregion
            #region const int ALERTDETAIL = 1;
                /// <summary>
                /// ALERTDETAIL Parameter
                /// </summary>
                const int ALERTDETAIL = 1;
            #endregion
            #region const int ALERTTYPE = 0;
                /// <summary>
                /// ALERTTYPE Parameter
                /// </summary>
                /// <remarks>
                /// To mark the alert type
                /// </remarks>
                const int ALERTTYPE = 0;
            #endregion
            #region const int TIME = 1;
                /// <summary>
                /// TIME Parameter
                /// </summary>
                /// <remarks>
                /// To mark the time
                /// </remarks>
                const int TIME = 1;
            #endregion

            //End: const int TIME = 1;
                
        #endregion

        #region Public Property Implementations
            /// <summary>
            /// The IsTestAlert Property
            /// </summary>
			/// <value>
			/// Set the IsTestAlert Property
			/// </value>
			/// <remarks>
            /// The IsTestAlert of AlertReceiver sets the value of Test Alert to True or False.
            /// The user must include in this application a instance of AlertReceiver and set its IsTestAlert Property.           
            /// </remarks>
			/// <example> The following example Sets the IsTestAlert Property.
			/// <code>
            ///     AlertReceiver alertReceiverObject; 
            ///     alertReceiverObject.IsTestAlert=true
			/// </code>
			/// </example>	
            public bool IsTestAlert
            {
                set
                {
                    bTestAlert = value;
                }
            }

            /// <summary>
            /// The Password Property
            /// </summary>
			/// <value>
			/// Set the Password Property
			/// </value>
			/// <remarks>
            /// The Password of User Login must contain within the instance of AlertReceiver class.
            /// The user must include in this application a instance of AlertReceiver and set its Password Property.
            /// This will set the class to requests the Alerts from the Nvr by User defined Login with secure connection (http over ssl).            
            /// </remarks>
			/// <example> The following example Sets the Password Property.
			/// <code>
            ///     AlertReceiver alertReceiverObject; 
            ///     alertReceiverObject.Password="password";
			/// </code>
			/// </example>	
            public string Password
            {
                set
                {
                    strPassword = value;
                }
            }

            /// <summary>
            /// The Username Property
            /// </summary>
			/// <value>
			/// Set the Username Property
			/// </value>
			/// <remarks>
            /// The Username of User Login must contain within the instance of AlertReceiver class
            /// The user must include in this application a instance of AlertReceiver and set its Username Property.
            /// This will set the class to requests the Alerts from the Nvr by User defined Login with secure connection (http over ssl).            
            /// </remarks>
			/// <example> The following example Sets the Username Property.
			/// <code>
            ///     AlertReceiver alertReceiverObject; 
            ///     alertReceiverObject.UserName="UserName";
			/// </code>
			/// </example>	
            public string UserName
            {
                set
                {
                    strUserName = value;
                }
            }

            /// <summary>
            /// The Width of Picture Property
            /// </summary>
			/// <value>
			/// Set the Width of Picture Property
			/// </value>
			/// <remarks>
            /// The Width of Picture displays the size of width in integer.
            /// The user must include in this application a instance of AlertReceiver and set its width In this Picture Property.
            /// This will set the class to set the display size layout of the width in integer.            
            /// </remarks>
			/// <example> The following example Sets the Width of Picture Property.
			/// <code>
            ///     AlertReceiver alertReceiverObject;
            ///     alertReceiverObject.SSPICWIDTH=184;
			/// </code>
			/// </example>	
            public int SSPICWIDTH
            {
                get
                {
                    return iPicWidth;
                }
                set
                {
                    iPicWidth = value;
                }
            }

            /// <summary>
            /// The Height of Picture Property
            /// </summary>
			/// <value>
			/// Set the Height of Picture Property
			/// </value>
			/// <remarks>
            /// The Height of Picture displays the size of height in integer
            /// The user must include in this application a instance of AlertReceiver and set its height In this Picture Property.
            /// This will set the class to set the display size layout of the height in integer.           
            /// </remarks>
			/// <example> The following example Sets the Height of Picture Property.
			/// <code>
            ///     AlertReceiver alertReceiverObject; 
            ///     alertReceiverObject.SSPICHEIGHT=120;
			/// </code>
			/// </example>	
            public int SSPICHEIGHT
            {
                get
                {
                    return iPicHeight;
                }
                set
                {
                    iPicHeight = value;
                }
            }

            /// <summary>
            /// The Property for Encrypting the NVR to view the Alert.
            /// </summary>
			/// <value>
			/// Set the Encrypted Property
			/// </value>
			/// <remarks>
            /// The user must include in this application a instance of AlertReceiver and set its Encrypted Property.
            /// Both values select the common protocol prefix.
            /// </remarks>
			/// <example> The following example Sets the Encrypted Property.
			/// <code>
            ///     AlertReceiver alertReceiverObject; 
            ///     alertReceiverObject.Encrypted=true
			/// </code>
			/// </example>	
            public bool Encrypted
            {
                set
                {
                    if (value.Equals(true))
                        strPROTOCOL = CommonLib.ProtocolPrefix;
                    else
                        strPROTOCOL = CommonLib.ProtocolPrefix;
                }
            }

            /// <summary>
            /// The IsGettingAlert Property.
            /// </summary>
			/// <value>
			/// Gets or Sets the Boolean value for IsGettingAlert Property.
			/// </value>
			/// <remarks>
            /// IsGettingAlert Property is used to Get or Set the Boolean Value for identifying the Alert status Received or Not
            /// The IsGettingAlert Property to store the GetAlert Thread flag so that
            /// the GetAlert can return and exit when StopAlert sets it to false.
            /// </remarks>
			/// <example> The following example Gets or Sets the IsGettingAlert Property.
			/// <code>
            ///     AlertReceiver alertReceiverObject; 
            ///     alertReceiverObject.IsGettingAlert=true
            ///     alertReceiverObject.IsGettingAlert
			/// </code>
			/// </example>	
            public bool IsGettingAlert
            {
                get
                {
                    return bGettingAlert;
                }
                set
                {
                    bGettingAlert = value;
                }
            }

            /// <summary>
            /// The IsPollingNvr Property
            /// </summary>
			/// <value>
			/// Gets or Sets the Boolean value for IsPollingNvr Property
			/// </value>
			/// <remarks>
            /// The IsPollingNvr is used to Get or Set the Boolean Value for Polling the NVR based on the Time Interval of polling.
            /// The IsPollingNvr Property to store the Polling flag so that the Polling can return 
            /// and exit when StopAlert sets it to false.
            /// </remarks>
			/// <example> The following example Gets or Sets the IsPollingNvr Property.
			/// <code>
            ///     AlertReceiver alertReceiverObject; 
            ///     alertReceiverObject.IsPollingNvr=true
            ///     alertReceiverObject.IsPollingNvr
			/// </code>
			/// </example>	
            public bool IsPollingNvr
            {
                get
                {
                    return bPollingNvr;
                }
                set
                {
                    bPollingNvr = value;
                }
            }
        #endregion

        #region Event Handling Implementations
            #region Event Declarations
                #region public event AlertRxHandler AlertReceived;
                /// <summary>
                /// Fires when an Alert is Received
                /// </summary>
                /// <seealso cref="Mivibex.Lib.VZAlert">VZAlert</seealso>
                [Description("Fires when an Alert is Received")]
                [Category("Action")]
                public event AlertRxHandler AlertReceived;
                #endregion
            #endregion
            #region Event Delegate Declarations
                #region public delegate void AlertRxHandler(VZAlert pobjAlert);
                /// <summary>
                /// Delegate Function Called to Handler The Alert based on the Event "AlertReceived"
                /// </summary>
                /// <param name="pobjAlert">
                /// Object of VZAlert
                /// </param>
                /// <seealso cref="Mivibex.Lib.VZAlert">VZAlert</seealso>
                public delegate void AlertRxHandler(VZAlert pobjAlert);
                #endregion
            #endregion
            #region Event Wrapper Methods
                /// <summary>
                /// The On Alert Received
                /// </summary>
                /// <returns>
                /// void
                /// </returns>
                /// <seealso cref="Mivibex.Lib.VZAlert">VZAlert</seealso>
                protected virtual void OnAlertReceived(VZAlert pobjAlert)
                {
                    if (AlertReceived != null)
                    {
                        if (bTestAlert && !pobjAlert.getCategory().Equals("VZMD"))
                            return;
                        AlertReceived(pobjAlert);
                    }
                }

                /// <summary>
                /// Clean Up 
                /// </summary>
                ///<returns>
                /// void
                /// </returns>
                public void Dispose()
                {
                    stopAlerts();
                    stopPolling();
                }
            #endregion
        #endregion

        #region Enum ZerverHealthAlertCategories
            /// <summary>
			/// The enumeration to identify the Nvr is Down or Up
			/// </summary>
            public enum ZerverHealthAlertCategories
            {
                /// <summary>
                /// The Stopped state means Nvr is Down
                /// </summary>
                ZERVER_DOWN,                
                /// <summary>
                /// The Running state means Nvr is Up.
                /// </summary>
                ZERVER_UP
            }
        #endregion
     
		#region Public Methods Implementations
            #region public AlertReceiver(...;
                 /// <summary>
                /// AlertReceiver Contructor
                /// </summary>
                public AlertReceiver(string pstrNvrIP, short[] psiCamIndexArr,string pstrUserName, string pstrPassword)
                {
                    this.strNvrIP = pstrNvrIP;
                    this.siCamIndexArr = psiCamIndexArr;

                    this.UserName = pstrUserName;
                    this.Password = pstrPassword;
               }
            #endregion

            #region public void startAlerts(bool pbAllCameras)...
                /// <summary>
                /// AlertReceiver Start Alert.
                /// </summary>
                /// <returns>
                /// void
                /// </returns>
                /// <param name="pbAllCameras">
                /// Request the alerts of all cameras
                /// </param>
                public void startAlerts(bool pbAllCameras)
                {
                    try
                    {
                        if (IsGettingAlert.Equals(false))
                        {
                            bAllCameras = pbAllCameras;
                            mCollecting_NvrAlertsThread = new Thread(new ThreadStart(requestAlerts));
                            mCollecting_NvrAlertsThread.IsBackground = true;
                            mCollecting_NvrAlertsThread.Start();

                            IsGettingAlert = true;
                        }
                    }
                    catch (Exception Err)
                    {
                        logError("startAlerts", Err);
                    }
               }
            #endregion

            #region public void startPolling(int piPollInterval)...
                /// <summary>
                /// AlertReceiver Start Polling.
                /// </summary>
                /// <returns>
                /// void
                /// </returns>
                /// <param name="piPollInterval">
                /// The Interval to Poll the Nvr for the Connection.
                /// </param>
                /// <seealso cref="Mivibex.Lib.VZAlert">VZAlert</seealso>
                public void startPolling(int piPollInterval)
                {
                    try
                    {
                        mPolling_NvrThread = new Thread(new ThreadStart(pollNvr));
                        mPolling_NvrThread.IsBackground = true;
                        mPolling_NvrThread.Start();

                        IsPollingNvr = true;

                        miPollInterval = piPollInterval;
                    }
                    catch (Exception Err)
                    {
                        logError("startPolling", Err);
                    }
                }
            #endregion

            #region public bool stopAlerts()
                /// <summary>
                /// AlertReceiver Stop Alert.
                /// </summary>
                /// <returns>
                /// True when the pending alert request was aborted
                /// </returns>
                /// <seealso cref="Mivibex.Lib.VZAlert">VZAlert</seealso>
                public bool stopAlerts()
                {
                    if (IsGettingAlert)
                    {
                        mCollecting_NvrAlertsThread.Abort();
                        if (AlertReq != null)
                        {
                            AlertReq.Abort();
                            IsGettingAlert = false;
                            return true;
                        }
                    }
                    return false;
                }
            #endregion

            #region public bool stopPolling()
                /// <summary>
                /// AlertReceiver Stop Polling.
                /// </summary>
                /// <returns>
                /// True when the pending poll request was aborted
                /// </returns>
                /// <seealso cref="Mivibex.Lib.VZAlert">VZAlert</seealso>
                public bool stopPolling()
                {
                    if (IsPollingNvr)
                    {
                        mPolling_NvrThread.Abort();
                        if (PollReq != null)
                        {
                            PollReq.Abort();
                            return true;
                        }
                    }
                    return false;
                }
            #endregion
        //End: public bool stopPolling()
        #endregion

		#region Private Methods Implementations
            #region private void requestAlerts()
                /// <summary>
                /// Thread to get request the alert method.
                /// </summary>
                /// <returns>
                /// void
                /// </returns>
                /// <seealso cref="Mivibex.Lib.VZAlert">VZAlert</seealso>
                private void requestAlerts()
                {
                    string strAlertURL = CommonLib.ProtocolPrefix + strNvrIP + "/vz-cgi/receiveAlerts?camIndex=";

                    //buid the camera array string
                    int i = 1;
                    foreach (short siIndex in siCamIndexArr)
                    {
                        strAlertURL = strAlertURL + siIndex;
                        if (i != siCamIndexArr.Length)
                        {
                            i++;
                            strAlertURL = strAlertURL + COMMA;
                        }
                    }
                    if (bAllCameras.Equals(true))
                        strAlertURL = strAlertURL + "&allCams=1";

                    if (bTestAlert.Equals(true))
                        strAlertURL = strAlertURL + "&test=1";

                    //Loop till Server terminates connection
                    while (true)
                    {
                        Stream stream = null;
                        try
                        {
                            //Create the connection and follow through 
                            //the messaging format given in the SDK
                            AlertReq =
                                (HttpWebRequest)System.Net.WebRequest.Create(strAlertURL);
                            AlertReq.PreAuthenticate = true;
                            NetworkCredential myCredentials =
                                new NetworkCredential(strUserName, strPassword);
                            AlertReq.Credentials = myCredentials;
                            AlertReq.Timeout = 65000;
                            stream = AlertReq.GetResponse().GetResponseStream();
                            StreamReader sr = new StreamReader(stream);
                            string strIn = "";
                            strIn = sr.ReadLine();

                            while (strIn != null)
                            {
                                while ((strIn.StartsWith("--theboundary")) || (strIn.StartsWith("Content"))
                                    || (strIn == ""))
                                    strIn = sr.ReadLine();
                                if (strIn != null && strIn != "NOP")    //New alert
                                {
                                    string[] strarrParams = null;
                                    strarrParams = splitString(strIn, COMMA);
                                    string strAlertId = strarrParams[CAMINDEX];
                                    string strAlertDetail = strarrParams[ALERTDETAIL];
                                    string[] strarrTimeAndType = null;
                                    strarrTimeAndType = splitString(strAlertDetail, COLON);
                                    string strAlertType = strarrTimeAndType[ALERTTYPE];
                                    string strTime = strarrTimeAndType[TIME];
                                    string strDescription = "";

                                    string[] strarrDateAndTime = null;
                                    strarrDateAndTime = splitString(strTime, "=");
                                    strTime = strarrDateAndTime[1];
                                    strarrDateAndTime = null;

                                    strarrDateAndTime = splitString(strTime, "/");

                                    #region VZAlert objVZAlert = new VZAlert();
                                        // Creates the new Instance of the object for VZAlert
                                        VZAlert objVZAlert = new VZAlert();
                                    //End: VZAlert objVZAlert = new VZAlert();
                                    #endregion
                                    objVZAlert.setServerIP(strNvrIP);

                                    objVZAlert.setAlertTime(new DateTime(Int32.Parse(strarrDateAndTime[YEAR])
                                                                , Int32.Parse(strarrDateAndTime[MONTH])
                                                                , Int32.Parse(strarrDateAndTime[DAY])
                                                                , Int32.Parse(strarrDateAndTime[HOUR])
                                                                , Int32.Parse(strarrDateAndTime[MIN])
                                                                , Int32.Parse(strarrDateAndTime[SEC])));

                                    objVZAlert.setCategory(strAlertType);
                                    objVZAlert.setCameraId(strNvrIP + GETCAM_CAMIDCHAR + strAlertId);
                                    objVZAlert.setCameraIndex(Int32.Parse(strAlertId));
                                    objVZAlert.setSnapShot1
                                        (createSnapshotUrl(CommonLib.ProtocolPrefix + strUserName + ":" + strPassword
                                                                + "@" + strNvrIP + "/vz-cgi/snapshot?camIndex=" + strAlertId
                                                                + "&year=" + strarrDateAndTime[YEAR]
                                                                + "&month=" + strarrDateAndTime[MONTH]
                                                                + "&day=" + strarrDateAndTime[DAY]
                                                                + "&hour=" + strarrDateAndTime[HOUR]
                                                                + "&minute=" + strarrDateAndTime[MIN]
                                                                + "&second=" + strarrDateAndTime[SEC]));
                                    objVZAlert.setSnapShot2
                                        (createSnapshotUrl(CommonLib.ProtocolPrefix + strUserName + ":" + strPassword
                                                                + "@" + strNvrIP + "/vz-cgi/snapshot?camIndex=" + strAlertId
                                                                + "&year=" + strarrDateAndTime[YEAR]
                                                                + "&month=" + strarrDateAndTime[MONTH]
                                                                + "&day=" + strarrDateAndTime[DAY]
                                                                + "&hour=" + strarrDateAndTime[HOUR]
                                                                + "&minute=" + strarrDateAndTime[MIN]
                                                                + "&second=" + (Int32.Parse(strarrDateAndTime[SEC]) + 1).ToString()));
                                    #region switch (strAlertType)
                                        // Based on the Alert Type the description is built.
                                        switch (strAlertType)
                                        {
                                            #region case "CAMMD":
                                            // Notify the Alert type added in Camera Alert String
                                            case "CAMMD":
                                                if (strarrTimeAndType.Length.Equals(CAMMD_PARAMLEN))
                                                {
                                                    if (strarrTimeAndType[2] != "")
                                                        strDescription = strarrTimeAndType[2];
                                                    else
                                                        strDescription = "Motion Detected by Camera";
                                                }
                                                else
                                                    strDescription = "Motion Detected by Camera";
                                                break;
                                                //End: case "CAMMD":
                                            #endregion
                                            #region case "VZMD":
                                            // Notify the Alert type added in Video Alert String
                                            case "VZMD":
                                                if (strarrTimeAndType.Length.Equals(VZMD_PARAMLEN))
                                                {
                                                    if (strarrTimeAndType[2] != "")
                                                    {
                                                        strDescription = "Motion Detected in "
                                                                            + strarrTimeAndType[2];
                                                    }
                                                    else
                                                        strDescription = "Motion Detected";
                                                    int iYear = Int32.Parse(strarrTimeAndType[3]);
                                                    int iMonth = Int32.Parse(strarrTimeAndType[4]);
                                                    int iDay = Int32.Parse(strarrTimeAndType[5]);
                                                    String sVZMDParamLen = objVZAlert.sVZMDRegion = strarrTimeAndType[VZMD_PARAMLEN - 1];
                                                }
                                                break;
                                                //End: case "VZMD":
                                            #endregion
                                            #region case "USERPANIC":
                                            // Notify the Alert type added in Panic Alert String
                                            case "USERPANIC":
                                                if (strarrTimeAndType.Length.Equals(PANIC_PARAMLEN))
                                                {
                                                    if (strarrTimeAndType[2] != "")
                                                        strDescription = "USERPANIC from " + strarrTimeAndType[2]
                                                                            + ": " + strarrTimeAndType[3];
                                                    else
                                                        strDescription = "USERPANIC";
                                                }
                                                break;
                                            #endregion
                                            #region case "VIZIONX":
                                            // Notify the Alert type added in VizionXMulti Alert String
                                            case "VIZIONX":
                                                strDescription = "VIZIONX Alert: ";
                                                if (strarrTimeAndType.Length.Equals(VIZONX_PARAMLEN))
                                                {
                                                    strDescription = strDescription + strarrTimeAndType[2];
                                                    int iYear = Int32.Parse(strarrTimeAndType[3]);
                                                    int iMonth = Int32.Parse(strarrTimeAndType[4]);
                                                    int iDay = Int32.Parse(strarrTimeAndType[5]);
                                                    int iHour = Int32.Parse(strarrTimeAndType[6]);
                                                    int iMinute = Int32.Parse(strarrTimeAndType[7]);
                                                    double dLatitude = Double.Parse(strarrTimeAndType[8]);
                                                    double dLongitude = Double.Parse(strarrTimeAndType[9]);
                                                    int iShootTime = Int32.Parse(strarrTimeAndType[10]);
                                                }
                                                else
                                                    strDescription = strDescription + "Unknown Message";
                                                break;
                                                //End: case "VIZIONX":
                                            #endregion
                                            #region case "OBJECTVIDEO":
                                            //  Notify the String for Object Video
                                            case "OBJECTVIDEO":
                                                strDescription = "OBJECT VIDEO Test Alert";
                                                break;
                                            #endregion
                                            #region case "ACOUSTIC SENSOR":
                                            //  Notify the String for Acoustic Sensor
                                            case "ACOUSTIC SENSOR":
                                                strDescription = "ACOUSTIC SENSOR Alert: ";
                                                if (strarrTimeAndType.Length.Equals(ACOUSTIC_PARAMLEN))
                                                {
                                                    strDescription = strDescription + strarrTimeAndType[2];
                                                }
                                                break;
                                            #endregion
                                            #region case "VIDEOLOSS":
                                            //  Notify the String when Video Loss / Signal Issue 
                                            case "VIDEOLOSS":
                                                if (strarrTimeAndType.Length.Equals(VIDEOLOSS_PARAMLEN))
                                                {
                                                    if (strarrTimeAndType[3] != "")
                                                        strDescription = strarrTimeAndType[3];
                                                    else
                                                        strDescription = "VIDEOLOSS";
                                                }
                                                break;
                                            //End: case VIDEOLOSS:"
                                            #endregion
                                            #region default:
                                            // Unknown Alert Type
                                            default:
                                                if (strAlertType != "")
                                                {
                                                    strDescription = "Alert from " + strAlertType;
                                                }
                                                else
                                                {
                                                    // Means that there is no Alert Type
                                                    strDescription = "Test Alert";
                                                }
                                                break;
                                            #endregion
                                        }
                                    //End: switch (strAlertType)
                                    #endregion
                                    objVZAlert.setDescription(strDescription);
                                    OnAlertReceived(objVZAlert);
                                }

                                while ((strIn.StartsWith("--theboundary")).Equals(false))
                                    strIn = sr.ReadLine();
                                strIn = sr.ReadLine();
                            }//while ((strIn != null)) ENDS
                            stream.Close();
                        }
                        catch (ArgumentOutOfRangeException Err)
                        {
                            logError("requestAlerts", Err);
                        }
                        catch (WebException Err)
                        {
                            if (Err.Status == WebExceptionStatus.ConnectionClosed
                                    || Err.Status == WebExceptionStatus.ConnectFailure
                                    || Err.Status == WebExceptionStatus.ProtocolError)
                                logError("requestAlerts", Err); 
                        }
                        catch (ThreadAbortException)
                        {
                        }
                        catch (Exception Err)
                        {
                            logError("requestAlerts", Err);
                        }
                        finally
                        {
                            if (stream != null)
                                stream.Close();
                        }
                    }
                }
            //End: private void requestAlerts()
            #endregion

            #region private void pollNvr()
                /// <summary>
                /// Thread to Poll the Alert method.
                /// </summary>
                /// <returns>
                /// void
                /// </returns>
                /// <seealso cref="Mivibex.Lib.VZAlert">VZAlert</seealso>
                private void pollNvr()
                {
                    string strAlertURL = CommonLib.ProtocolPrefix + strNvrIP + "/vz-cgi/doCameraUserAuth";

                    //Loop till server terminates connection
                    while (true)
                    {
                        try
                        {
                            //Create the connection and follow through 
                            //the messaging format given in the SDK
                            PollReq = (HttpWebRequest)System.Net.WebRequest.Create(strAlertURL);
                            PollReq.PreAuthenticate = true;
                            NetworkCredential myCredentials =
                                new NetworkCredential(strUserName, strPassword);
                            PollReq.Credentials = myCredentials;
                            PollReq.Timeout = 60000;

                            Stream stream = PollReq.GetResponse().GetResponseStream();
                            StreamReader sr = new StreamReader(stream);
                            string strIn = "";
                            strIn = sr.ReadLine();
                            stream.Close();

                            if (mNvrDown) //If Nvr was Down, report it is Up again
                            {
                                mNvrDown = false;
                                raiseNvrAlert(ZerverHealthAlertCategories.ZERVER_UP.ToString());
                            }
                        }
                        catch (ArgumentOutOfRangeException)
                        {
                        }
                        catch (WebException Err)
                        {
                            if (Err.Status == WebExceptionStatus.ProtocolError)
                                logError("pollZerver", Err); 
                            else if (Err.Status == WebExceptionStatus.ConnectionClosed
                                    || Err.Status == WebExceptionStatus.ConnectFailure
                                    || Err.Status ==  WebExceptionStatus.Timeout)
                            {
                                mNvrDown = true;
                                raiseNvrAlert(ZerverHealthAlertCategories.ZERVER_DOWN.ToString());
                            }
                        }
                        catch (ThreadAbortException)
                        {
                        }
                        catch (Exception Err)
                        {
                            logError("pollNvr", Err);
                        }
                        Thread.Sleep(miPollInterval);
                    }
                }
            //End: private void pollNvr()
            #endregion

            #region private void raiseNvrAlert(string alertCategory)
                /// <summary>
                /// Raise an alert when the Nvr goes Down or comes Up
                /// </summary>
                /// <param name="alertCategory">
                /// Its a string will be passed
                /// </param>
                /// <returns>
                /// void
                /// </returns>
                /// <seealso cref="Mivibex.Lib.VZAlert">VZAlert</seealso>
                private void raiseNvrAlert(string alertCategory)
                {
                    try
                    {
                        VZAlert objVZAlert = new VZAlert();
                        objVZAlert.setServerIP(strNvrIP);
                        objVZAlert.setAlertTime(System.DateTime.Now);
                        objVZAlert.setCameraIndex(-1);
                        objVZAlert.setCategory(alertCategory);

                        if (alertCategory.Equals(ZerverHealthAlertCategories.ZERVER_DOWN.ToString()))
                            objVZAlert.setDescription("Unable to Communicate with Nvr");
                        else
                            objVZAlert.setDescription("Nvr Up");
                        OnAlertReceived(objVZAlert);
                    }
                    catch (Exception)
                    {
                    }
                }
            //End: private void raiseNvrAlert(string alertCategory)
            #endregion

            #region Utility Routines
                #region private void logError(string pstrFun, Exception pEx)
                    /// <summary>
                    /// logError
                    /// </summary>
                    /// <returns>
                    /// void
                    /// </returns>
                    internal void logError(string pstrFun, Exception pEx)
                    {
                        CommonLib.logError(ModuleName, pstrFun, pEx);
                    }
                //End: logError
                #endregion

                #region private static void showError(string pstrFun, string pstrError)
                    /// <summary>
                    /// showError
                    /// </summary>
                    /// <returns>
                    /// void
                    /// </returns>
                    internal static void showError(string pstrFun, string pstrError)
                    {
                        MessageBox.Show(pstrError
                                    , ModuleName
                                    + "-" + pstrFun
                                    , MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                //End: showError
                #endregion

                #region private static string[] splitString(string parentString, string delimStr)
                    /// <summary>
                    /// splitString
                    /// </summary>
                    /// <returns>
                    /// The split parts
                    /// </returns>
                    internal static string[] splitString(string parentString, string delimStr)
                    {
                        string[] resultArray = null;
                        char[] delimiter = delimStr.ToCharArray();
                        resultArray = parentString.Split(delimiter);
                        return resultArray;
                    }
                //End: splitString
                #endregion

                #region private string createSnapshotUrl(string psURL)
                    /// <summary>
                    /// createSnapshotUrl
                    /// </summary>
                    /// <returns>
                    /// The snapshot html page
                    /// </returns>
                    internal string createSnapshotUrl(string psURL)
                    {
                        String sRetVal;

                        sRetVal = "about:<html><body scroll='no' leftmargin='0' topmargin='0' rightmargin='0' "
                                        + "bottommargin='0' ><center>"
                                        + "<img src=\"" + encodeAttribute(psURL) + "\" "
                                        + "width=" + SSPICWIDTH + " height=" + SSPICHEIGHT + "></img>"
                                        + "</center></body></html>";
                        return sRetVal;
                    }

                    private static string encodeAttribute(string psValue)
                    {
                        if (psValue == null)
                            return "";
                        return psValue.Replace("&", "&amp;")
                                      .Replace("<", "&lt;")
                                      .Replace(">", "&gt;")
                                      .Replace("\"", "&quot;");
                    }
                //End: createSnapshotUrl;
                #endregion

                #region public string getNvrIP()
                    /// <summary>
			        /// The getNvrIP routine..
			        /// </summary>
			        /// <returns>
			        /// Nvr IP
			        /// </returns>
                    public string getNvrIP()
				    {
					    return strNvrIP;
				    }
				//End: getNvrIP()
                #endregion

                #region public short[] getCamIndexArray(short psiSlotNo)
                    /// <summary>
				    /// The getCamIndexArray routine..
				    /// </summary>
				    /// <returns>
				    /// Camera Index array
				    /// </returns>
                    public short[] getCamIndexArray(short psiSlotNo)
					{
						return siCamIndexArr;
                    }
                //End: getCamIndexArray(short psiSlotNo)
                #endregion
            #endregion
        #endregion
	}
}//End namespace Mivibex.Controls
