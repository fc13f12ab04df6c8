/*
 * Event data that carries a single DeviceAlert from an access device to subscribers. The alert is
 * read-only after construction.
 */
using System;
using Mivibex.Lib;

namespace com.mivibex.BeltaLin
{
    [Serializable]
    public class AccessAlertEventArgs : EventArgs
    {
        private DeviceAlert _accessAlert;
        public AccessAlertEventArgs(DeviceAlert alert)
        {
            _accessAlert = alert;
        }

        public DeviceAlert AccessAlert
        {
            get { return _accessAlert; }
        }
    }
}
