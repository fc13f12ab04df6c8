/*
 * Event data describing a controller device that appeared on or left the network. The device's
 * base URL authority, serial number and display name are copied from the UPnP device at
 * construction.
 */
using System;
using System.Text.RegularExpressions;




using Intel.UPNP;

namespace com.mivibex.BeltaLin
{
    [Serializable]
    public class DeviceControllerEventArgs : EventArgs
    {
        [Serializable]
        public enum EnumEventType
        {
            CONTROLLER_ADDED,
            CONTROLLER_REMOVED
        }
        private string _deviceIP;
        private string _deviceMacId;
        private string _deviceName;
        private EnumEventType _eventType;

        /// <summary>
        /// If the device or one of its properties is null, the NullReferenceException is logged and
        /// the remaining fields stay null. EventType is not set here, so it defaults to
        /// CONTROLLER_ADDED, the first enum member, until a caller assigns it.
        /// </summary>
        public DeviceControllerEventArgs(UPnPDevice d)
        {
            try
            {
                // Uri.Authority is the host, plus the port when it is not the scheme's default.
                // This value can therefore carry a port as well as an address.
                deviceIP = d.BaseURL.Authority;
                deviceMacId = d.SerialNumber;
                deviceName = getServerName(d.FriendlyName);
            }
            catch (NullReferenceException e)
            {
                MiviBexAccessCtrlManager.logError("DeviceControllerEventArgs()", e);
            }
        }
        /// <summary>
        /// Returns the text between the parentheses only when the name holds exactly two
        /// parenthesis characters. For "Door Ctrl (Lobby)", they are found at indexes 10 and 16,
        /// the length is 16 - 11 = 5, and the result is "Lobby".
        /// </summary>
        private string getServerName(string fullName)
        {
            string truncName = fullName;
            Regex rx = new Regex(@"[()]");
            MatchCollection matches = rx.Matches(fullName);
            if (matches.Count == 2)
            {
                int start = matches[1].Index - (matches[0].Index + 1);
                // An empty pair "()" gives 0 and a reversed pair ")(" gives a negative length.
                // Both keep the full name.
                if (start > 0)
                {
                    try
                    {
                        truncName = fullName.Substring(matches[0].Index + 1, start);
                    }
                    catch (Exception ex)
                    {
                        MiviBexAccessCtrlManager.logError("getServerName()", ex);
                    }
                }
            }
            return truncName ;
        }

        public string deviceIP
        {
            get { return _deviceIP; }
            set { _deviceIP = value; }
        }

        public string deviceMacId
        {
            get { return _deviceMacId; }
            set { _deviceMacId = value; }
        }

        public string deviceName
        {
            get { return _deviceName; }
            set { _deviceName = value; }
        }


        public EnumEventType EventType
        {
            get { return _eventType; }
            set { _eventType = value; }
        }
    }
}
