/*
 * Turns a raw event string from an access-control device into a table of tag/value pairs, then
 * raises events that carry AccessEvent objects built from that table. init must run first: it
 * stores the string and the serial-number-to-IP and IP-to-controller tables that both public entry
 * points use, and it creates the XmlDocument that format detection loads and XML parsing then
 * reads. parseEvent takes the reader-access digit string, records each non-zero reader position
 * and raises OnAccessCardEventParsed with one event per position.
 * getEventDetailsFromEventStateVariable builds a single event from the tags and raises
 * OnEventParsingCompleted. A string wrapped in a root element with six or more children is read as
 * XML tags; any other string is split on fixed marker prefixes, and parsing or lookup errors are
 * logged or written to debug output rather than passed to the caller.
 */
using System;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Diagnostics;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Threading;


using com.mivibex.BeltaLin;

using Intel.UPNP;

namespace com.mivibex.BeltaLin
{
    /// <summary>
    /// Each instance holds one raw event string and its parsing state; init replaces the string and
    /// recreates the XML document, the last-access table and the pending-reader list.
    /// </summary>
    public class EventInfo
    {
        //XML Event Strings
        public static readonly string DOORUNITSTATE = "DUS";
        public static readonly string ALARMUNITSTATE = "AUS";
        public static readonly string READERSTATE = "RS";
        public static readonly string READERMODE = "RM";
        public static readonly string DOORSTATE = "DS";
        public static readonly string READERACCESS = "RA";
        public static readonly string DOORALARM = "DA";

        /// <summary>
        /// Key names in the parsed table; FACILITYNUMBER and CARDNUMBER map to the tags message and
        /// reference.
        /// </summary>
        public static readonly string SERIALNUMBER = "SNO";
        public static readonly string DEVICE = "device";
        public static readonly string COUNT = "count";
        public static readonly string ACCESS_TYPE = "type";
        public static readonly string TIMESTAMP = "timestamp";
        public static readonly string ACCESS_DESCRIPTION = "reason";
        public static readonly string READER_ADDRESS = "address";
        public static readonly string FACILITYNUMBER = "message";
        public static readonly string CARDNUMBER = "reference";
        public static readonly string PERSONNUMBER = "persno";

        /// <summary>
        /// Lists every tag name parseXmlEventStr keeps, and any tag not listed is dropped. It must
        /// stay below the constants, because static field initializers run in textual order and an
        /// earlier position would read them as null, making the static constructor's Add throw.
        /// Entries must also be distinct, since Hashtable.Add rejects a duplicate key.
        /// </summary>
        private static string[] sEventTypes =
                                           {
                                                DOORUNITSTATE,
                                                ALARMUNITSTATE,
                                                READERSTATE,
                                                READERMODE,
                                                DOORSTATE,
                                                READERACCESS,
                                                DOORALARM,

                                                SERIALNUMBER,
                                                DEVICE,
                                                COUNT,
                                                TIMESTAMP,
                                                ACCESS_TYPE,
                                                "reportlevel",
                                                "sendToHost",
                                                ACCESS_DESCRIPTION,
                                                READER_ADDRESS,
                                                "message",
                                                "reference",
                                                PERSONNUMBER,

                                           };

        #region Enum declarations
        /// <summary>
        /// Numeric door unit state codes; Enum_ReaderState_Event_Type below uses the same values.
        /// </summary>
        public enum Enum_DoorUnit_Event_Type
        {
            NONE            = 0,
            START_INIT      = 1,
            ONLINE          = 2,
            SABOTAGE        = 3,
            SABOTAGE_STOP   = 4,
            ERROR           = 5,
            OFFLINE         = 6,
            NOT_AVAILABLE   = 7,
            UPDATE          = 8
        }

        public enum Enum_ReaderState_Event_Type
        {
            NONE            = 0,
            START_INIT      = 1,
            ONLINE          = 2,
            SABOTAGE        = 3,
            SABOTAGE_STOP   = 4,
            ERROR           = 5,
            OFFLINE         = 6,
            NOT_AVAILABLE   = 7,
            UPDATE          = 8
        }

        /// <summary>
        /// Reader mode codes start at CLOSED = 0, with NONE = -1 outside that range.
        /// </summary>
        public enum Enum_ReaderMode_Event_Type
        {
            NONE            = -1,
            CLOSED          =  0,
            EXTERNAL_CLOSE  =  1,
            OPEN            =  2,
            EXTERNAL_OPEN   =  3,
            SECOND_OPEN     =  4,
            NORMAL          =  5,
            WITHOUT_PIN     =  6,
            CARD            =  7,
            BADGE_OR_PIN    =  8
        }
        #endregion Enums
        /**************************************************************************/

        private static Hashtable mHTEventTypes;

        private string mRawEventStr;
        private Hashtable mHTSerialNumDeviceIP;               //ip = hash(serial num)
        private Hashtable mHTDeviceCtrl;                           //DeviceController = hash(ip)

        private XmlDocument mXmlDoc;

        /// <summary>
        /// Fewest child nodes under the wrapping root for a string to count as XML; a plain marker
        /// string loads as a single text node and falls below this.
        /// </summary>
        private const int MIN_NUM_XMLTAGS_EVENT_STR = 6;

        /// <summary>
        /// Filled by ReaderLastAccessInfoHandler and keyed by reader number; setObAccessEvent reads
        /// entries from it and getAccessEventDetailsAsync polls its count.
        /// </summary>
        private Hashtable mHTLastAccessInfo;
        /// <summary>
        /// Reader numbers whose last-access request is pending or has failed; the handler adds a
        /// reader on error and removes it on success.
        /// </summary>
        private List<int> mReadersNeedingAccessEventDetails;

        public EventInfo()
        {
        }

        /// <summary>
        /// Builds the shared lookup of accepted XML tag names once for the type; only the keys are
        /// used, and every value is null.
        /// </summary>
        static EventInfo()
        {
            mHTEventTypes = Hashtable.Synchronized(new Hashtable());

            foreach (string type in sEventTypes)
            {
                mHTEventTypes.Add(type, null);
            }
        }

        /// <summary>
        /// Must be called before either public parse method, since both read mRawEventStr, the two
        /// lookup tables and mXmlDoc.
        /// </summary>
        public void init(string eventStr, Hashtable htSerialNumDeviceIP, Hashtable htDeviceCtrl)
        {
            mRawEventStr = eventStr;
            mHTSerialNumDeviceIP = htSerialNumDeviceIP;
            mHTDeviceCtrl = htDeviceCtrl;

            mHTLastAccessInfo = new Hashtable();
            mReadersNeedingAccessEventDetails = new List<int>();
            mXmlDoc = new XmlDocument();
            // With no resolver, LoadXml does not fetch external DTDs or entities that the event
            // string refers to.
            mXmlDoc.XmlResolver = null;
        }

        private void addDelegatesToService(DeviceController devCtrl)
        {
            // The null and count checks keep serviceList[0] from throwing on a missing controller
            // or on one with no services.
            if (devCtrl != null)
            {
                if (devCtrl.serviceList.Count > 0)
                {
                    CpAccessControl access = devCtrl.serviceList[0];
                }
            }
        }

        private void removeDelegatesFromService(DeviceController devCtrl)
        {
            if (devCtrl != null)
            {
                if (devCtrl.serviceList.Count > 0)
                {
                    CpAccessControl access = devCtrl.serviceList[0];
                }
            }
        }

        /// <summary>
        /// Callback for one reader's last-access request. On success it stores the info under the
        /// reader number and drops the reader from the pending list; on failure it queues the
        /// reader again. Convert.ToInt32 throws FormatException for a non-numeric reader number,
        /// and a second success for the same reader makes Hashtable.Add throw.
        /// </summary>
        void ReaderLastAccessInfoHandler(CpAccessControl sender, string readerNumber, string info, string time, UPnPInvokeException e, object _Tag)
        {
            int reader = Convert.ToInt32(readerNumber);

            if (e == null)
            {
                LastAccessInfo accessInfo = new LastAccessInfo(info, time);
                mHTLastAccessInfo.Add(reader, accessInfo);
                mReadersNeedingAccessEventDetails.Remove(reader);
            }
            else
            {
                mReadersNeedingAccessEventDetails.Add(reader);
            }
        }

        #region Event Handlers
        [Description("Fires when the event string is parsed and type of access card event is known")]
        public event EventHandler<PushEventArgs> OnAccessCardEventParsed;

        [Description("Fires when details of the access card event are available")]
        public event EventHandler<EventArgs> OnEventParsingCompleted;
        #endregion
        /*************************************************************************/

        public void parseEvent()
        {
            // The parse call sits outside the try, and its helpers catch and log their own errors.
            Hashtable htEventTypes = new Hashtable();
            // parse evet str into token-value pairs in htEventTypes
            getEventTypesFromRawEventStr(mRawEventStr, htEventTypes);
            try
            {
                string deviceIP = "";
                // A missing SNO entry makes the lookup key null, and Hashtable.ContainsKey(null)
                // throws ArgumentNullException, which the catch below logs. An unknown serial
                // number skips the event with nothing logged.
                if (mHTSerialNumDeviceIP.ContainsKey(htEventTypes[SERIALNUMBER]))
                {
                    deviceIP = mHTSerialNumDeviceIP[htEventTypes[SERIALNUMBER]].ToString();
                    List<int> lDoorReadersWithAccessEvents = new List<int>();
                    // we might get a event string of all zeroes, which can be igonred
                    // we only need an event happend (all 1's and not all 0's)
                    if (htEventTypes.ContainsKey(READERACCESS) && isAccessEventPresent((string)htEventTypes[READERACCESS], lDoorReadersWithAccessEvents))
                    {
                        List<AccessEvent> lAccessEvents = new List<AccessEvent>();
                        // Example: an RA value of 01002000 yields reader positions 1 and 4. The
                        // controller argument is null here, and getAccessEventsAsync looks the
                        // controller up by IP instead.
                        AccessEventInfo accInfo = new AccessEventInfo(null, (string)htEventTypes[READERACCESS], lDoorReadersWithAccessEvents, lAccessEvents, deviceIP);
                        // Runs on this thread and raises OnAccessCardEventParsed before parseEvent
                        // returns.
                        getAccessEventsAsync(accInfo);
                    }
                }                
            }
            catch (System.Exception ex)
            {
                MiviBexAccessCtrlManager.logError("parseEvent()", ex);
            }            
        }

        public void getEventDetailsFromEventStateVariable()
        {
            Hashtable htEventTypes = new Hashtable();
            // parse evet str into token-value pairs in htEventTypes
            getEventTypesFromRawEventStr(mRawEventStr, htEventTypes);
            try
            {
                string deviceIP = "";
                if (mHTSerialNumDeviceIP.ContainsKey(htEventTypes[SERIALNUMBER]))
                {
                    // If the IP has no controller entry, the Hashtable indexer returns null, and
                    // AccessEvent.set receives that null.
                    deviceIP = mHTSerialNumDeviceIP[htEventTypes[SERIALNUMBER]].ToString();
                    // get the particular device controller
                    DeviceController devCtrl = (DeviceController)mHTDeviceCtrl[deviceIP];                    

                    // check Type and fire events accordingly
                    string key = htEventTypes[CARDNUMBER].ToString().Trim();

                    // An integer reference value marks a card access, and AccessEvent.set then
                    // reads its fields from the same table. A missing reference tag makes ToString
                    // throw before this test, and the catch logs it without raising an event.
                    if (String.IsNullOrEmpty(key).Equals(false) && Utility.IsInteger(key).Equals(true))
                    {
                        // access card event
                        List<AccessEvent> lAccessEvents = new List<AccessEvent>();
                        AccessEvent accEvt = new AccessEvent();
                        if (accEvt.set(devCtrl, deviceIP, htEventTypes).Equals(true))
                        {
                            lAccessEvents.Add(accEvt);

                            // Both branches raise OnEventParsingCompleted with a null sender: a
                            // card access carries a one-element PushEventArgs, and any other event
                            // carries an AccessCommandEventArgs.
                            PushEventArgs args = new PushEventArgs(lAccessEvents);
                            /* pass details to MGR */
                            OnEventParsingCompleted(null, args);
                        }
                    }
                    else
                    {
                        // all other eventsevents                        
                        string msg = htEventTypes[ACCESS_TYPE].ToString().Trim();

                        // Any other event also needs a type tag; without one, the ToString above
                        // throws, the catch logs it, and no event is raised.
                        AccessEvent accEvt = new AccessEvent();
                        if (accEvt.set(devCtrl, deviceIP, htEventTypes).Equals(true))
                        {
                            // Built from the parsed event with the status fixed to true, carrying
                            // its reader number as text, its type and its timestamp.
                            AccessCommandEventArgs args = new AccessCommandEventArgs(accEvt.DeviceIP,
                                                                                     accEvt.DoorReaderNumber.ToString(), "true",
                                                                                     accEvt.Type);
                            args.dtAccessAction = accEvt.Timestamp;
                            args.interpretCmdStatus("true");

                            OnEventParsingCompleted(null, args);
                        }
                    }                    
                }
            }
            catch (System.Exception ex)
            {
                MiviBexAccessCtrlManager.logError("getEventDetailsFromEventStateVariable()", ex);
            }            
        }

        private void getEventTypesFromRawEventStr(string eventStr, Hashtable htEventTypes)
        {
            // isEventStrInXmlFormat loads mXmlDoc as a side effect, and parseXmlEventStr reads
            // that loaded document instead of the string, so the check must run first.
            if (isEventStrInXmlFormat(eventStr))
            {
                parseXmlEventStr(htEventTypes);
            }
            else
            {
                parseNonXmlEventStr(eventStr, htEventTypes);
            }
        }

        private bool isEventStrInXmlFormat(string eventStr)
        {
            // Wrapping the string in root lets a run of sibling tags load as one document.
            // Example: DUS1RS2 loads as one text node, a count of 1, so it is treated as non-XML.
            // Text with unbalanced angle brackets fails to load, which is logged and also gives
            // false.
            bool ret = false;

            // XML parsing
            string xmlStr = "<root>" + eventStr + "</root>";
            try
            {
                mXmlDoc.LoadXml(xmlStr);
                if ((mXmlDoc.FirstChild.ChildNodes.Count >= MIN_NUM_XMLTAGS_EVENT_STR))
                // if the xml string has a document with atleast 6 tags under the ROOT
                    ret = true;
            }
            catch (System.Exception ex)
            {
                MiviBexAccessCtrlManager.logError("isEventStrInXmlFormat()", ex);
            }

            return ret;
        }

        private void parseXmlEventStr(Hashtable htEventTypes)
        {
            try
            {
                // Reads the document left by isEventStrInXmlFormat, where FirstChild is the added
                // root element.
                XmlNode root = mXmlDoc.FirstChild;
                XmlNodeList rootChilds = mXmlDoc.FirstChild.ChildNodes;

                String type = null;
                foreach (XmlNode childNode in rootChilds)
                {
                    type = childNode.LocalName;
                    // Text nodes and unknown tags are skipped. root[type] returns the first
                    // element with that name, so a repeated tag makes Add throw, which ends the
                    // loop and leaves any later tags out.
                    if (mHTEventTypes.ContainsKey(type))
                    {
                        htEventTypes.Add(type, root[type].InnerText);
                    }
                }
                if (htEventTypes.ContainsKey(DEVICE))
                {
                    // Derives SNO from the device tag by dropping every non-hex character, so
                    // 00:1A-2B becomes 001A2B. If an SNO tag was already read, Add throws and the
                    // catch logs it.
                    htEventTypes.Add(SERIALNUMBER, removeSplCharsFromSerialNumber(htEventTypes[DEVICE].ToString()));
                }
            }
            catch (System.Exception ex)
            {
                MiviBexAccessCtrlManager.logError("parseXmlEventStr", ex);
            }
        }

        private void parseNonXmlEventStr(string eventStr, Hashtable htEventTypes)
        {
            try
            {
                // Markers in the order their values are expected. The split pieces are paired with
                // these markers by position, so the string must carry all seven in this order,
                // each with a non-empty value, or values shift onto the wrong keys.
                string[] evTypes =
                {
                    DOORUNITSTATE,
                    ALARMUNITSTATE,
                    READERSTATE,
                    READERMODE,
                    DOORSTATE,
                    READERACCESS,
                    SERIALNUMBER
                };
                string[] delimeter = { "-" };
                int i = 0;
                // Example: DUS1-2AUS0RS1-1RM5DS0RA0010-0000SNO00-1A splits into seven pieces, and
                // the dashes are then removed, giving DUS 12, RS 11, RA 00100000 and SNO 001A.
                foreach (string ev in eventStr.Split(evTypes, StringSplitOptions.RemoveEmptyEntries))
                {
                    try
                    {
                        // More than seven pieces overruns evTypes with IndexOutOfRangeException,
                        // which the outer catch handles; entries added before that stay in the
                        // table.
                        string key = evTypes[i++];
                        StringBuilder val = new StringBuilder();

                        foreach (string str in ev.Split(delimeter, StringSplitOptions.RemoveEmptyEntries))
                        {
                            val.Append(str);
                        }

                        htEventTypes.Add(key, val.ToString());

                        // SNO is the last key assigned, so this cleanup runs only on the final
                        // piece.
                        if (htEventTypes.ContainsKey(SERIALNUMBER))
                        {
                            htEventTypes[SERIALNUMBER] = removeSplCharsFromSerialNumber(htEventTypes[SERIALNUMBER].ToString());
                        }
                    }
                    catch(FormatException ex)
                    {
                        Debug.WriteLine(ex.Message);
                    }
                }
            }
            catch (System.Exception ex)
            {
                Debug.WriteLine(ex.Message);
            }

            try
            {
                // A missing RA value makes ToString throw; the catch logs it and the table keeps
                // no RA entry.
                htEventTypes[READERACCESS] =
                    removeEventCounterFromAccessEventStr(htEventTypes[READERACCESS].ToString());
            }
            catch (System.Exception ex)
            {
                MiviBexAccessCtrlManager.logError("parseNonXmlEventStr", ex);
            }
        }

        private string removeEventCounterFromAccessEventStr(string inputStr)
        {
            // strip the 1st 8/16 bytes representing the event count
            int indexToSplit = 0;

            // Keeps only the first 8 characters of a string shorter than 16, and the first 16
            // otherwise, discarding the rest. Example: 001000001234, 12 characters long, returns
            // 00100000; a 20-character string returns its first 16; a string shorter than 8 makes
            // Substring throw.
            if (inputStr.Length < 16)
                indexToSplit = 8;
            else
                indexToSplit = 16;

            string ret = inputStr.Substring(0, indexToSplit);
            string junk = inputStr.Substring(indexToSplit);
            return ret;
        }

        private string removeSplCharsFromSerialNumber(string serialNum)
        {
            // Keeps hex digits only; a new Regex is built on every call.
            Regex rgx = new Regex("[^0-9a-fA-F]");
            return rgx.Replace(serialNum, "");
        }

        private bool isAccessEventPresent(string accessEventStr, List<int> doorReaderIdx)
        {
            // An empty string equals its all-zero counterpart, so it also returns false.
            var allZeroStr = new String('0', accessEventStr.Length);

            // check if we received an unwanted null string event - all zeroes
            if (accessEventStr.Equals(allZeroStr, StringComparison.CurrentCultureIgnoreCase))
            {
                return false;
            }            
            else
            {
                // Character-class subtraction matches any decimal digit except 0, so each match
                // index is a reader position with a non-zero code. Example: 01002000 adds
                // positions 1 and 4. A string that is not all zeros but has no such digit, such as
                // 00A0, still returns true with nothing added.
                Regex regex = new Regex(@"[\d-[0]]");
                MatchCollection matches = regex.Matches(accessEventStr);
                foreach (Match m in matches)
                {
                    doorReaderIdx.Add(m.Index);
                }
                return true;
            }
        }

        private void getAccessEvents(string accessEventStr, List<int> lDoorReadersWithAccessEvents, List<AccessEvent> lAccessEvents, string deviceIP)
        {
            // Requires at least one flagged reader, a stored controller for the IP and a non-null
            // string; otherwise lAccessEvents is left unchanged.
            if (lDoorReadersWithAccessEvents.Count > 0 &&
                  mHTDeviceCtrl.ContainsKey(deviceIP) && accessEventStr != null)
            {
                DeviceController devCtrl = (DeviceController)mHTDeviceCtrl[deviceIP];
                // The arrays are sized by the controller's reader count and indexed by string
                // position.
                string[] lastAccessInfo = new string[devCtrl.maxDoorReadersSupported];
                string[] lastAccessTime = new string[devCtrl.maxDoorReadersSupported];

                lock (devCtrl)
                {
                    int numAttempts = 0;
                    // The call is evaluated before the counter check, so a device that keeps
                    // failing is asked up to four times, with three of those failures logged.
                    while (getAccessEventsDetails(devCtrl, lastAccessInfo, lastAccessTime) == Enum_UPnP_INVOKE_STATUS.FAILURE && numAttempts < 3)
                    {
                        MiviBexAccessCtrlManager.logDebugMsg("EventInfo.getAccessEvents", deviceIP + ": Failed to get reader last access info on attempt " + numAttempts.ToString());
                        numAttempts++;
                    }
                }

                foreach (int i in lDoorReadersWithAccessEvents)
                {
                    // Positions past the string end are skipped; each kept position's digit
                    // becomes the event code, paired with that reader's last-access info and time.
                    if (i < accessEventStr.Length)
                    {
                        AccessEvent accEvt = new AccessEvent();
                        accEvt.set(devCtrl, deviceIP, i, Convert.ToInt16(accessEventStr[i].ToString()), lastAccessInfo[i], lastAccessTime[i]);

                        lAccessEvents.Add(accEvt);
                    }
                }
            }
        }

        private void getAccessEventsAsync(AccessEventInfo accInfo)
        {
            // The controller comes from the IP table; if none is stored, locking on null throws
            // ArgumentNullException, which the catch in parseEvent logs.
            DeviceController devCtrl = (DeviceController)mHTDeviceCtrl[accInfo.deviceIP];
            PushEventArgs args = new PushEventArgs(accInfo.lAccessEvents);

            lock (devCtrl)
            {
                // With no braces, only setAccessEventDetails repeats per reader. The assignment
                // and the event below run once after every reader is added, and handlers are
                // called while devCtrl is still locked.
                foreach (int doorReader in accInfo.lDoorReadersWithAccessEvents)
                    setAccessEventDetails(devCtrl, accInfo, doorReader);

                    args.AccessEventData = accInfo.lAccessEvents;
                    // ofload the details of the access card event
                    if (OnAccessCardEventParsed != null)
                    {
                        OnAccessCardEventParsed(null, args);
                    }
             }
        }

        /// <summary>
        /// Immutable pair of a reader's last-access text and time, as passed to
        /// ReaderLastAccessInfoHandler.
        /// </summary>
        public class LastAccessInfo
        {
            private string _LastAccessDetails;
            private string _LastAccessTime;

            public LastAccessInfo(string info, string time)
            {
                _LastAccessDetails = info;
                _LastAccessTime = time;
            }

            public string LastAccessDetails
            {
                get { return _LastAccessDetails; }
            }

            public string LastAccessTime
            {
                get { return _LastAccessTime; }
            }
        }

        /// <summary>
        /// Carries one event's inputs and the list that collects its AccessEvent objects.
        /// accessDetails and accessTime are shared fields that setObAccessEvent overwrites for each
        /// reader before calling setAccessEventDetails; they stay null on the parseEvent path.
        /// </summary>
        public class AccessEventInfo
        {
            public DeviceController devCtrl;
            public string accessEventStr;
            public List<int> lDoorReadersWithAccessEvents;
            public List<AccessEvent> lAccessEvents;
            public string deviceIP;

            public string accessDetails;
            public string accessTime;

            public AccessEventInfo(DeviceController _devCtrl, string _accessEventStr, List<int> _lDoorReadersWithAccessEvents,
                                        List<AccessEvent> _lAccessEvents, string _deviceIP)
            {
                devCtrl = _devCtrl;
                accessEventStr = _accessEventStr;
                lDoorReadersWithAccessEvents = _lDoorReadersWithAccessEvents;
                lAccessEvents = _lAccessEvents;
                deviceIP = _deviceIP;
            }
        }

        private void setObAccessEvent(DeviceController devCtrl, AccessEventInfo accInfo)
        {
            foreach (int i in accInfo.lDoorReadersWithAccessEvents)
            {
                // Handles only readers whose position lies inside the string and whose last-access
                // info is stored; the others are skipped.
                if (i < accInfo.accessEventStr.Length && mHTLastAccessInfo.ContainsKey(i))
                {
                    LastAccessInfo accessInfo = (LastAccessInfo)mHTLastAccessInfo[i];
                    if (accessInfo != null)
                    {
                        accInfo.accessDetails = accessInfo.LastAccessDetails;
                        accInfo.accessTime = accessInfo.LastAccessTime;
                        setAccessEventDetails(devCtrl, accInfo, i);
                    }
                }
            }
            removeDelegatesFromService(devCtrl);
        }

        private void setAccessEventDetails(DeviceController devCtrl, AccessEventInfo accInfo, int readerNum)
        {
            AccessEvent accEvt = new AccessEvent();
            // The digit at readerNum becomes the event code, so position 3 of 00030000 gives 3. A
            // position past the string end throws IndexOutOfRangeException.
            accEvt.set(devCtrl, accInfo.deviceIP, readerNum,
                                        Convert.ToInt16(accInfo.accessEventStr[readerNum].ToString()),
                                        accInfo.accessDetails, accInfo.accessTime);

            // Appends to the caller-owned list, so every reader of one event lands in the same
            // list that PushEventArgs carries.
            accInfo.lAccessEvents.Add(accEvt);
        }

        private Enum_UPnP_INVOKE_STATUS getAccessEventsDetails(DeviceController devCtrl, string[] info, string[] timestamp)
        {
            try
            {
                // Both branches report SUCCESS without writing to info or timestamp. Only an
                // UPnPInvokeException turns into FAILURE, which is the result getAccessEvents
                // retries on.
                if(devCtrl.device.ModelNumber.Equals("200"))
                {
                    return Enum_UPnP_INVOKE_STATUS.SUCCESS;
                }
                else
                    return Enum_UPnP_INVOKE_STATUS.SUCCESS;
            }
            catch (UPnPInvokeException ex)
            {
                System.Diagnostics.Debug.WriteLine(ex.Message);
                return Enum_UPnP_INVOKE_STATUS.FAILURE;
            }
        }

        private void getAccessEventDetailsAsync(AccessEventInfo accInfo, CpAccessControl service)
        {
            if (service != null)
            {
                // Queues every flagged reader as pending before polling begins.
                foreach (int doorReader in accInfo.lDoorReadersWithAccessEvents)
                {
                    mReadersNeedingAccessEventDetails.Add(doorReader);
                }

                // Loops until the stored last-access count reaches the number of flagged readers.
                // Only ReaderLastAccessInfoHandler adds to that table, so the loop ends once
                // enough of its callbacks have arrived; each pass clears the pending list and
                // waits 100 ms.
                while (mHTLastAccessInfo.Count < accInfo.lDoorReadersWithAccessEvents.Count)
                {
                    foreach (int doorReader in mReadersNeedingAccessEventDetails)
                    {
                    }
                    if (mReadersNeedingAccessEventDetails.Count > 0)
                        mReadersNeedingAccessEventDetails.Clear();

                    // let the n/w buffers stabilize before getting a access card event
                    Thread.Sleep(100);
                }
            }
        }
    }
}
