using System;
using System.Collections;
using System.Text;
using System.Text.RegularExpressions;


namespace com.mivibex.BeltaLin
{
	/// <summary>
	/// Represents an access-related event that occurs on the network.
	/// Stores data by parsing timestamp and event details from a string.
	/// </summary>
	[Serializable]
	public class AccessEvent
	{
		#region Constants
		/// <summary>
		/// Keywords to identify relevant data inside an event detail string.
		/// These keywords are followed by delimiters separating one set of information from another. Delimiters in this implementation consists of a single dash.
		///  </summary>
		private const string cREADERADDRESS = "ADDRESS";
		private const string cTYPE = "TYPE";
		private const string cCARDNUM = "BADGENUMBER";
		private const string cPERSONNUM = "PERSNO";
		private const string cFACILITY = "FACILITIY";
		#endregion

		#region Types
		[Serializable]
		public enum AccessType : int
		{
			/// <summary>
			/// These values are the event symbols taken by the first set overload. The table-driven
			/// path uses the 2xx and 3xx codes in setAccessType instead.
			/// </summary>
			NONE = 0,
			ACCESS_GRANTED = 1,
			ACCESS_GRANTED_WITH_THREAT = 2,
			ACCESS_DENIED = 3,
			ACCESS_DENIED_UNKNOWN_BADGE = 4,
			ACCESS_BUTTON = 5,
			ACCESS_USER = 6,
			ACCESS_BUTTON_DENIED = 7
		}
		#endregion


		#region Data Members
		private string _deviceIP;
		private int _doorReaderNumber;
		private string _doorReaderName;			//as of 07/17/2009 only in XML/eventmanager log to provide detail of UPnP event trigger as reader#
		private MiviBexAccessCtrlManager.Enum_AccessActions _type;
		private string _description;

		private string _cardNumber;
		private string _personId;
		private string _facility;
        
        private DateTime _timestamp;
        #endregion

		#region Properties
		public string DeviceIP
		{
			get	{return _deviceIP;}
		}
		public int DoorReaderNumber
		{
			get	{return _doorReaderNumber;}
		}
		public string DoorReaderName
		{
			get	{return _doorReaderName;}
		}
		public MiviBexAccessCtrlManager.Enum_AccessActions Type
		{
			get	{return _type;}
		}
		public string Description
		{
			get	{return _description;}
		}
		public DateTime Timestamp
		{
			get {return _timestamp;}
		}
		public string CardNumber
		{
			get {return _cardNumber;}
		}
		public string PersonId
		{
			get {return _personId;}
		}
		#endregion

		#region Public Methods
		public void set(DeviceController devCtrl, string deviceIP, int doorReaderNumber, short eventSymbol, string accessEventStr, string timestamp)
		{
			_deviceIP = deviceIP;
			// No bounds check on this path, so the caller must pass an index that exists in
			// devCtrl.doorReaders.
			setDoorReaderDetails(devCtrl, deviceIP, doorReaderNumber);

			// Sized to the keyword count, which must stay at least five because setEventDetails
			// reads slots 2 to 4. A null event string leaves every slot null.
			string[] eventDetails = new string[mKeywords.Length];
			if (accessEventStr != null)
			{
				parseEventDetails(accessEventStr, eventDetails);
			}

			setEventDetails(eventSymbol, eventDetails);
			setTimestamp(timestamp);
		}

		/// <summary>
		/// Copies event details of the external event to the Access Event.
		/// After the details are copied, the event is checked for duplicates.
		/// </summary>
		/// <param name="htEventTypes">a table that contains event details.</param>
		/// <returns>bool</returns>
		public bool set(DeviceController devCtrl, string deviceIP, Hashtable htEventTypes)
		{
			bool result = false;
			_deviceIP = deviceIP;
			try
			{
				// A missing table key makes ToString throw; the catch below logs it and the method
				// returns false, with any fields already set left in place.
				int doorReaderNumber = getDoorReaderNumber(htEventTypes[EventInfo.READER_ADDRESS].ToString());
				// getDoorReaderNumber returns -1 for unknown addresses, so this rejects them as
				// well as readers that are not configured.
				if (doorReaderNumber >= 0 && doorReaderNumber < devCtrl.doorReaders.Count)
				{
					setDoorReaderDetails(devCtrl, deviceIP, doorReaderNumber);

					if(setAccessDetails(htEventTypes) == true)
					{
						// Reader, type and timestamp must all be set before isEventUnique, because
						// its key is built from them.
						setTimestamp(htEventTypes[EventInfo.TIMESTAMP].ToString());

						//Make sure the new event is not a dupliate
						if (isEventUnique())
						{
							result = true;
						}
					}
				}
			}
			catch (Exception ex)
			{
				MiviBexAccessCtrlManager.logError("AccessEvent_set()", ex);
			}

			return result;
		}
		#endregion

		#region Private Methods

		/// <summary>
		/// Splits the event string into keywords and corresponding values.
		/// Currently there are 5 keywords stored in the String array.
		///  <param name="eventDetails">a string array of length 5 receiving the detail strings</param>
		///  <param name="eventStr">event string that contains access information</param>
		/// </summary>
		private void parseEventDetails(string eventStr, string[] eventDetails)
		{
			int index = 0;

			// Values land in slots by the order they appear in the string, not by which keyword
			// preceded them. Splitting is case-sensitive and empty pieces are dropped, so a
			// missing keyword shifts later values one slot down.
			string[] detailArrayString = eventStr.Split(mKeywords, StringSplitOptions.RemoveEmptyEntries);
			for (int i = 0; i < detailArrayString.Length; i++)
			{
				string currentValue = detailArrayString[i];
				StringBuilder word = new StringBuilder();
				// The dash delimiters are removed and the remaining pieces joined, so a value like
				// "-12-34" becomes "1234".
				string[] keyVal = currentValue.Split(mDelimiters, StringSplitOptions.RemoveEmptyEntries);
				for (int j = 0; j < keyVal.Length; j++)
				{
					string s = keyVal[j];
					word.Append(s);

				}
				try
				{
					// More than five pieces overflow the array; the extra values are logged and
					// ignored, and the loop carries on.
					eventDetails[index++] = word.ToString();
				}
				catch(IndexOutOfRangeException argEx)
				{
					MiviBexAccessCtrlManager.logError("parseEventDetails", argEx);
				}
			}
		}
		
		/// <summary>
		/// Sets the currently configured Door Reader details in the store access event.
		/// </summary>
		/// <param name="deviceIP">address of the controller.</param>
		private void setDoorReaderDetails(DeviceController devCtrl, string deviceIP, int doorReaderIdx)
		{
			_doorReaderNumber = doorReaderIdx; 
			DoorReaderInfo drInfo = devCtrl.doorReaders[doorReaderIdx];
			_doorReaderName = drInfo.name;
		}

		/// <summary>
		/// Sets the fields within AccessEvent for description, event type, person and card number.
		/// </summary>
		///  <param name="symbol">a numerical value corresponding to the accessd event archived on the controller.</param>
		/// <param name="eventDetails">String array containing detail data used to put into data members of the Access Event.</param>
		private void setEventDetails(short eventSymbol, string[] eventDetails)
		{
			string description = "";
			MiviBexAccessCtrlManager.Enum_AccessActions type = MiviBexAccessCtrlManager.Enum_AccessActions.NONE;
			// Symbols outside the AccessType values leave the type as NONE and the description
			// empty.
			switch ((AccessType)eventSymbol)
			{
				case AccessType.ACCESS_GRANTED:
					description = "ACCESS GRANTED";
					type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_GRANTED;
					break;
				case AccessType.ACCESS_GRANTED_WITH_THREAT:
					description = "ACCESS GRANTED WITH THREAT";
					type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_GRANTED_WITH_THREAT;
					break;
				case AccessType.ACCESS_DENIED:
					description = "ACCESS DENIED";
					type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_DENIED;
					break;
				case AccessType.ACCESS_DENIED_UNKNOWN_BADGE:
					description = "ACCESS DENIED UNKNOWN BADGE";
					type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_DENIED_UNKNOWN_BADGE;
					break;
				case AccessType.ACCESS_BUTTON:
					description = "ACCESS BUTTON";
					type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_BUTTON;
					break;
				case AccessType.ACCESS_USER:
					description = "ACCESS USER";
					type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_USER;
					break;
				case AccessType.ACCESS_BUTTON_DENIED:
					description = "ACCESS BUTTON DENIED";
					type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_BUTTON_DENIED;
					break;
			}
 
			_description = description;
			_type = type;
			_cardNumber = eventDetails[2];
			_personId = eventDetails[3];
			_facility = eventDetails[4];
		}

		/// <summary>
		/// Sets the access details based on external event to the internal access event fields.
		/// </summary>
		/// <param name="htEventTypes">table that contains event details.</param>
		/// <returns>true if event details are returned okay else false</returns>
		private bool setAccessDetails(Hashtable htEventTypes)
		{
			bool result = false;
			if (setAccessType(htEventTypes))
			{
				_personId = htEventTypes[EventInfo.PERSONNUMBER].ToString().Trim();
				_cardNumber = htEventTypes[EventInfo.CARDNUMBER].ToString().Trim();
				_facility =htEventTypes[EventInfo.FACILITYNUMBER].ToString().Trim();
				result = true;
			}
			return result;
		}
		
		/// <summary>
		/// So if need be access event types can be filtered out based on access type.
		/// The access code is stripped of everything but digits and parsed as an integer.
		/// Unknown codes leave the type unchanged and return false.
		///  </summary>
		private bool setAccessType(Hashtable htEventTypes)
		{
			bool result = true;
			Regex r = new Regex("[^0-9]", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
			string accessCode = htEventTypes[EventInfo.ACCESS_TYPE].ToString();
			// Non-digits are stripped first, so "AT-201" parses as 201. A code with no digits or
			// too many digits throws, which the caller catches.
			int typeVal = Convert.ToInt32(r.Replace(accessCode, "").Trim());
			string description = "";
			switch (typeVal)
			{
                case 201:
					description = "ACCESS GRANTED";
                    _type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_GRANTED;
					break;
                case 202:
					description = "ACCESS GRANTED";
                    _type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_GRANTED_WITH_THREAT;
					break;
                case 203:
					description = "ACCESS DENIED";
                    _type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_DENIED;
					break;
                case 204:
					description = "ACCESS DENIED";
                    _type = MiviBexAccessCtrlManager.Enum_AccessActions.ACCESS_DENIED_UNKNOWN_BADGE;
					break;
                // The door codes set no description, so _description keeps whatever value it
                // already had.
                case 206:
                    _type = MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR;
					break;
                case 302:
                    _type = MiviBexAccessCtrlManager.Enum_AccessActions.CLOSE_DOOR_STEADY;
					break;
                case 304:
                    _type = MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR_STEADY;
					break;
                case 305:
                    _type = MiviBexAccessCtrlManager.Enum_AccessActions.RESET_DOOR_STEADY;
					break;
				default:
					result = false;
					break;
			}
            
			// Only the access codes get the reader text appended. Digits and dashes are removed,
			// so "Main-Entry 12" gives "ACCESS GRANTED: MainEntry".
			if (String.IsNullOrEmpty(description) == false)
			{
				Regex replace = new Regex("[0-9-]", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
				string readerDescription  = htEventTypes[EventInfo.ACCESS_DESCRIPTION].ToString();
				readerDescription = replace.Replace(readerDescription, "").Trim();
				_description = description + ": " + readerDescription;
			}

			return result;
		}

		/// <summary>
		/// Sets the timestamp member of the AccessEvent.
		/// </summary>
		/// <param name="timestamp">a string containing raw timestamp data from the Conditional Event Symbol</param>
		private void setTimestamp(string timestamp)
		{
			if (timestamp != null)
			{
				string[] keyWords = { " " };
				String[] timestampArray = timestamp.Split(keyWords, StringSplitOptions.RemoveEmptyEntries);
				// Exactly three space-separated tokens are expected. The first is dropped and the
				// other two are parsed together as date and time, so "A B C" parses "B C". Any
				// other count leaves _timestamp unchanged.
				if (timestampArray.Length == 3)
				{
					timestamp = timestampArray[1] + " " + timestampArray[2];//skip time stamp in string
					try
					{
						// Parsing follows the current culture. Only FormatException is handled
						// here.
						_timestamp = DateTime.Parse(timestamp);
					}
					catch (FormatException fe)
					{
						MiviBexAccessCtrlManager.logError("AccessEvent.setTimestamp()", fe);
					}
				}
			}
		}

		/// <summary>
		/// Represents every door reader as a three place decimal, which is the  Access Event and Symbol information to be retrievdd.
		/// gets index of door reader address and returns index as an int.
		/// 0 always
		/// 1 always
		/// 2		= the index of the door reader to retrieve, it will match up with the specified user interface between the door reader name and the log data.
		/// </summary>
		/// <param name="reader_address">The door reader address obtained by checking a bit pattern to determine the index of the door reader</param>
		/// <returns>int representing the door reader index</returns>
		private int getDoorReaderNumber(string reader_address)
		{
			// The address reads as 0.b.c and maps to b * 2 + c, so "0.3.1" gives 7. Sixteen
			// readers at most; any other text stays -1.
			int doorReaderIndex = -1;
			reader_address = reader_address.Trim();
			switch (reader_address)
			{
                case "0.0.0":
					doorReaderIndex = 0;
					break;
                case "0.0.1":
					doorReaderIndex = 1;
					break;
                case "0.1.0":
					doorReaderIndex = 2;
					break;
                case "0.1.1":
					doorReaderIndex = 3;
					break;
                case "0.2.0":
					doorReaderIndex = 4;
					break;
                case "0.2.1":
					doorReaderIndex = 5;
					break;
                case "0.3.0":
					doorReaderIndex = 6;
					break;
                case "0.3.1":
					doorReaderIndex = 7;
					break;
                case "0.4.0":
					doorReaderIndex = 8;
					break;
                case "0.4.1":
					doorReaderIndex = 9;
					break;
                case "0.5.0":
					doorReaderIndex = 10;
					break;
                case "0.5.1":
					doorReaderIndex = 11;
					break;
                case "0.6.0":
					doorReaderIndex = 12;
					break;
                case "0.6.1":
					doorReaderIndex = 13;
					break;
                case "0.7.0":
					doorReaderIndex = 14;
					break;
                case "0.7.1":
					doorReaderIndex = 15;
					break;
			}
			return doorReaderIndex;
		}

		private bool isEventUnique()
		{
			bool result = false;
			// The table and queue are shared, so both are changed only under this lock to keep
			// them in step.
			lock (MiviBexAccessCtrlManager.htRecentEvents)
			{
                // The key holds Timestamp.ToString(), so two events of the same type on the same
                // reader within the same second count as one.
                string id = DeviceIP + "_" + DoorReaderNumber + "_" + Timestamp.ToString() + "_" + Type.ToString();
				if (MiviBexAccessCtrlManager.htRecentEvents.ContainsKey(id) == false)
				{
					result = true;
					MiviBexAccessCtrlManager.htRecentEvents.Add(id, "");
					// The queue keeps insertion order so the oldest keys can be dropped from the
					// table.
					MiviBexAccessCtrlManager.eventQueue.Enqueue(id);
					// Once the queue nears its limit, the oldest NUM_OLDEST_EVENTS_CLEAR keys are
					// removed, and an event seen again after that is accepted as new.
					if (MiviBexAccessCtrlManager.eventQueue.Count >= MiviBexAccessCtrlManager.EVENT_QUEUE_MAX_SIZE - 1)
					{
						for (int i = 0; i < MiviBexAccessCtrlManager.NUM_OLDEST_EVENTS_CLEAR; ++i)
						{
							MiviBexAccessCtrlManager.htRecentEvents.Remove(MiviBexAccessCtrlManager.eventQueue.Dequeue());
						}
					}
				}
			}
			return result;
		}
		#endregion

        #region Data Members	
        private string[] mKeywords = { cREADERADDRESS, cTYPE, cCARDNUM, cPERSONNUM, cFACILITY };
        private string[] mDelimiters = { "-" };
        #endregion
	}
}
