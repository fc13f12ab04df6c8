using System;
using System.Reflection;
using System.Collections;
using System.Net;
using System.Xml.Serialization;
using System.IO;
using PelneMex;

namespace com.mivibex.TXVZCommunication
{
	/// <summary>
	/// Provides a .NET object to represent each camera object returned by the getCamListXML API
	/// </summary>
	public class TXVZCamera
	{
		/// <summary>
		/// Name of the camera
		/// </summary>
		public string name;
		/// <summary>
		/// API camera index
		/// The index of this camera as expected by other API calls eg. ptzGotoPresetPoint
		/// </summary>
		public int camIndex;
		/// <summary>
		/// Brand of the camera
		/// </summary>
		public string brand;
		/// <summary>
		/// Model of the camera
		/// </summary>
		public string model;
		/// <summary>
		/// The recording mode currently applied to this camera
		/// </summary>
		public RecordingMode recordingMode;
		/// <summary>
		/// The recording resolution in normal mode currently applied to this camera
		/// </summary>
		public RecordingResolution recordingResolutionNormalMode;
		/// <summary>
		/// The recording resolution in alarm mode currently applied to this camera
		/// </summary>
		public RecordingResolution recordingResolutionAlarmMode;
		/// <summary>
		/// presetTourIntervalType
		/// </summary>
		public int presetTourIntervalType;
		/// <summary>
		/// zoomStep
		/// </summary>
		public int zoomStep;
		/// <summary>
		/// alarmPrebufferInSeconds
		/// The number of seconds media to record before the alert (vz prebuffer)
		/// </summary>
		public int alarmPrebufferInSeconds;
		/// <summary>
		/// alarmPostBufferInSeconds
		/// The number of seconds media to record after the alert (vz postbuffer)
		/// </summary>
		public int alarmPostBufferInSeconds;
		/// <summary>
		/// Is this camera a pan, tilt, zoom camera?
		/// </summary>
		public bool isPTZ;
		/// <summary>
		/// fpsFetchNormal
		/// The number of fps the camera is configured to retreive media at if no alert
		/// </summary>
		public int fpsFetchNormal;
		/// <summary>
		/// fpsFetchAlarm
		/// The number of fps the camera is configured to retrieve media at if an alarm is received
		/// </summary>
		public int fpsFetchAlarm;
		/// <summary>
		/// fpsRecNormal
		/// The number of fps the camera is configured to record at if no alert
		/// </summary>
		public int fpsRecNormal;
		/// <summary>
		/// fpsRecAlarm
		/// The number of fps the camera is configured to record at if an alarm 
		/// </summary>
		public int fpsRecAlarm;
		/// <summary>
		/// macAddress
		/// </summary>
		public string macAddress;

		/// <summary>
		/// The authlevel given for this user on this camera
		/// </summary>
		public UserLevel userLevel;
		/// <summary>
		/// IP camera or encoder determines which type of value is expected
		/// from, for example, the camToggle.cgi call
		/// </summary>
		public IPCamOrEncoder ipCamOrEncoder;
		/// <summary>
		/// The encoder channel of the camera
		/// </summary>
		public int encoderChannel;
		/// <summary>
		/// Is this authlevel allowed access to the lockout feature (it may still not be able
		/// to access the cam if lockedout is true
		/// </summary>
		public bool userCanLockout;
		/// <summary>
		///  Is the camera currently in a lockedout state?
		/// </summary>
		public bool currentLockoutStatus;
		/// <summary>
		/// presetRestoreTime
		/// </summary>
		public int presetRestoreTime;
		/// <summary>
		/// Is the camera set to change FPS on alert
		/// </summary>
		public bool increaseFPSOnAlert;
		/// <summary>
		/// Is the camera set to change resolution on alert
		/// </summary>
		public bool increaseResolutionOnAlert;
		/// <summary>
		/// The assigned unique id for the camera
		/// </summary>
		public string uniqueID;
		/// <summary>
		/// The video codec type
		/// </summary>
		public CodecType codec;
			
		/// <summary>
		/// The fisheye configuration mode for this camera
		/// </summary>
		public FishEyeMode fishEye = FishEyeMode.NO_FISHEYE;

		/// <summary>
		/// The site name of the camera
		/// </summary>
		public string siteName = "";
			
		/// <summary>
		/// Indicates if the camera is HD or not
		/// </summary>
		public bool isMegaPixel = true;
				
		/// <summary>
		/// ToString() override for class - outputs all public properties
		/// </summary>
		/// <returns>string containing list of all public properties of the object and values</returns>
		public override string ToString()
		{
			string result = "";
			// The type is looked up by its full name, so renaming the class or namespace makes
			// this return null and the next line throw.
			System.Type myType = System.Type.GetType("com.mivibex.TXVZCommunication.TXVZCamera");
			// GetFields returns only public fields, so private state never appears in the output
			// and the order is whatever reflection reports.
			FieldInfo[] _fieldInfo = myType.GetFields();
			for(int i = 0; i < _fieldInfo.Length; i++)
			{
				// Numbering uses the field index, so a skipped field would leave a gap in the
				// numbers.
				if(!_fieldInfo[i].IsSpecialName)
				{
					// A null field value prints as empty text after the colon; enum fields print
					// their member name.
					result += "\r\n\t[" + (i + 1) + "] " + _fieldInfo[i].Name + ": " + _fieldInfo[i].GetValue(this);
				}
			}
			return result;
		}
	};	
		
	/// <summary>
	/// TXVZCameraList is a container for retreiving camera list and parsing the 
	/// getCamListXML API returns into a TXVZCameraList object for use in the
	/// TXVZCommunication object.
	/// </summary>
	public class TXVZCameraList : ArrayList
	{
		/// <summary>
		/// Constructor, parses the server's camera list xml into TXVZCamera
		/// objects, the TXVZCamera objects are then available in the inherited ArrayList
		/// </summary>
		/// <param name="ipVZIPAddress">IP address or FQDN to the VZServer instance to be parsed</param>
		/// <param name="ipUserName">A username configured on the VZServer instance</param>
		/// <param name="ipPassword">the password for the configured username</param>
		/// <param name="ipUseEncryption">unused</param>
		/// <param name="iMilliSecTimeout">request timeout in milliseconds</param>
		public TXVZCameraList(string ipVZIPAddress, string ipUserName, string ipPassword, bool ipUseEncryption, int iMilliSecTimeout)
		{
			// The URL is built by plain concatenation, so the address may carry a port but must
			// not include a scheme or trailing path.
			HttpWebRequest myRequest = (HttpWebRequest)WebRequest.Create(CommonLib.ProtocolPrefix + ipVZIPAddress + "/vz-cgi/getCamListXML");
			// Sends the credentials with the first request instead of waiting for an
			// authentication challenge.
			myRequest.PreAuthenticate = true;
			NetworkCredential myCredential = new NetworkCredential(ipUserName,ipPassword);
			myRequest.Credentials = myCredential;
			// The timeout covers the wait for the response only; a value of zero or below other
			// than Timeout.Infinite makes the setter throw.
			myRequest.Timeout = iMilliSecTimeout;
			// Any non-success status, failed login or timeout throws a WebException here and no
			// list is built.
			HttpWebResponse myResponse = (HttpWebResponse)myRequest.GetResponse();
			Stream responseStream = myResponse.GetResponseStream();
			TextReader sr = new StreamReader(responseStream);
			// The root element must match the default name XmlSerializer expects for a TXVZCamera
			// array, and each child element name must match the field names exactly.
			XmlSerializer myXmlSerial = new XmlSerializer(typeof(TXVZCamera[]));
			// Elements missing for a field leave that field at its declared default, such as
			// NO_FISHEYE or isMegaPixel true; unknown enum text throws InvalidOperationException.
			TXVZCamera[] myCameras = (TXVZCamera[])myXmlSerial.Deserialize(sr);
			// Closing the reader also closes the response stream; on a failed parse this line is
			// skipped.
			sr.Close();
			// An empty camera list yields an empty collection rather than an error.
			for(int i = 0; i < myCameras.Length; i++)
			{
				Add(myCameras[i]);
			}
		}
		
		
		/// <summary>
		/// ToString() override for class, prints a string listing number and
		/// ToString()'s output of TXVZCamera class in list
		/// </summary>
		/// <returns>string listing all the cameras in this instance</returns>
		public override string ToString()
		{
			string result = "";
			// Each camera is cast to string through its own ToString, so the output nests one
			// tab-indented block per camera.
			for(int i = 0; i < this.Count; i += 1)
			{
				result += "\r\n[" + (i + 1) + "] " + this[i];
			}
			return result;
		}
	}
}
