/*
 * Describes one server: its name, IP, MAC, type, firmware, login credentials and connection flags,
 * plus a Hashtable of CameraInfo objects keyed by a short camera index. AddCamera inserts into
 * that table and increments the camera count in one step. setCameras and setTotalCameras replace
 * each of them independently. Serialization writes the table together with its CameraInfo entries,
 * which keep only their own serialized fields. The display index and firmware version are not
 * serialized.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;

namespace Mivibex.Lib.CamData
{
	/// <summary>
	/// Summary description for ServerInfo.
	/// </summary>
	[Serializable]
	public class ServerInfo : ISerializable
	{
		/// <summary>
		/// Backing field for DISPINDEX; it is not serialized.
		/// </summary>
		private short siIndex;
		
		private string strServerName;
		private string strServerIP;
		private string strServerMac;
		private string sServerType;

		private string strFirmwareVersion;

		private bool bIsRemote;

		private string sUsername;
		private string sPassword;
		private bool bLoggedIn;
		private bool bConnected;

		/// <summary>
		/// Incremented only by AddCamera and never recomputed from the table, so setCameras,
		/// setTotalCameras or edits made through getCameras can leave it different from
		/// htCameras.Count.
		/// </summary>
		private int iTotalCameras;

		//[cameraindex-camerainfo];
		private Hashtable htCameras;
		
		/// <summary>
		/// Only this constructor creates an empty table. After deserialization the table is
		/// whatever was stored, which may be null.
		/// </summary>
		public ServerInfo()
		{
			htCameras = new Hashtable();
		}

		public ServerInfo(SerializationInfo info, StreamingContext ctxt)
		{
			this.strServerName	= (String)info.GetValue("serverName", typeof(String));
			this.strServerIP	= (String)info.GetValue("serverIP", typeof(String));
			this.strServerMac	= (String)info.GetValue("serverMac", typeof(String));
			this.sServerType	= (String)info.GetValue("serverType", typeof(String));
			this.bIsRemote		= (bool)info.GetValue("IsRemote", typeof(bool));
			this.sUsername		= (String)info.GetValue("Username", typeof(String));
			this.sPassword		= (String)info.GetValue("Password", typeof(String));
			this.bLoggedIn		= (bool)info.GetValue("LoggedIn", typeof(bool));
			this.bConnected		= (bool)info.GetValue("Connected", typeof(bool));
			this.iTotalCameras	= (int)info.GetValue("TotalCameras", typeof(int));
			this.htCameras		= (Hashtable)info.GetValue("Cameras", typeof(Hashtable));
		}
		
		public void GetObjectData(SerializationInfo info, StreamingContext ctxt)
		{
			info.AddValue("serverName", this.strServerName);
			info.AddValue("serverIP", this.strServerIP);
			info.AddValue("serverMac", this.strServerMac);
			info.AddValue("serverType", this.sServerType);
			info.AddValue("IsRemote", this.bIsRemote);
			info.AddValue("Username", this.sUsername);
			info.AddValue("Password", this.sPassword);
			info.AddValue("LoggedIn", this.bLoggedIn);
			info.AddValue("Connected", this.bConnected);
			info.AddValue("TotalCameras", this.iTotalCameras);
			info.AddValue("Cameras", this.htCameras);
		}

		public short DISPINDEX
		{
			get
			{
				return siIndex;
			}
			set
			{
				siIndex = value;
			}
		}

		public string ZERVER_FIRMWARE
		{
			get
			{
				return this.strFirmwareVersion;
			}
			set
			{
				strFirmwareVersion = value;
			}
		}

		/// <summary>
		/// Hashtable.Add throws ArgumentException on a duplicate index before iTotalCameras is
		/// incremented, so a rejected add leaves the count unchanged. A null table makes the call
		/// silently do nothing. The key is boxed as a short, so a boxed int with the same value
		/// does not find it.
		/// </summary>
		public void AddCamera(short psiCamIndex, CameraInfo pobjCamera)
		{
			if(htCameras != null)
			{
				htCameras.Add(psiCamIndex, pobjCamera);
				iTotalCameras++;
			}
		}
		
		public string getServerName()
		{
			return this.strServerName;
		}

		public string getServerIP()
		{
			return this.strServerIP;
		}

		public string getServerMac()
		{
			return this.strServerMac;
		}

		public string getServerType()
		{
			return this.sServerType;
		}

		public bool getIsRemote()
		{
			return this.bIsRemote;
		}

		public string getUsername()
		{
			return this.sUsername;
		}

		public string getPassword()
		{
			return this.sPassword;
		}

		public bool getLoggedIn()
		{
			return this.bLoggedIn;
		}

		public bool getConnected()
		{
			return this.bConnected;
		}

		public int getTotalCameras()
		{
			return this.iTotalCameras;
		}

		/// <summary>
		/// Returns the live table, not a copy.
		/// </summary>
		public Hashtable getCameras()
		{
			return this.htCameras;
		}

		
		public void setServerName(string psServerName)
		{
			this.strServerName = psServerName;
		}

		public void setServerIP(string psServerIP)
		{
			this.strServerIP = psServerIP;
		}

		public void setServerMac(string psServerMac)
		{
			this.strServerMac = psServerMac;
		}

		public void setServerType(string psServerType)
		{
			this.sServerType = psServerType;
		}

		public void setIsRemote(bool pbIsRemote)
		{
			this.bIsRemote = pbIsRemote;
		}

		public void setUsername(string psUsername)
		{
			this.sUsername = psUsername;
		}

		public void setPassword(string psPassword)
		{
			this.sPassword = psPassword;
		}

		public void setLoggedIn(bool pbLoggedIn)
		{
			this.bLoggedIn = pbLoggedIn;
		}

		public void setConnected(bool pbConnected)
		{
			this.bConnected = pbConnected;
		}

		public void setTotalCameras(int piTotalCameras)
		{
			this.iTotalCameras = piTotalCameras;
		}

		/// <summary>
		/// Replaces the table by reference without touching iTotalCameras. Passing null makes
		/// AddCamera a no-op and makes getCamera throw NullReferenceException.
		/// </summary>
		public void setCameras(Hashtable palCameras)
		{
			this.htCameras = palCameras;
		}


		/// <summary>
		/// Returns null for an index that is not present, because the Hashtable indexer yields null
		/// for a missing key. The cast throws InvalidCastException if the stored value is not a
		/// CameraInfo.
		/// </summary>
		public CameraInfo getCamera(short psiCamIndex)
		{
			return (CameraInfo) htCameras[psiCamIndex];
		}		
	}
}
