/*
 * Event data that carries the list of door readers found for one device, keyed by its IP.
 */
using System;
using System.Collections.Generic;

namespace com.mivibex.BeltaLin
{
    [Serializable]
    public class DeviceListAvailableEventArgs : EventArgs
    {
        public string deviceIP;
        public List<DoorReaderInfo> doorReaders;

        public DeviceListAvailableEventArgs(string device_IP_addr, List<DoorReaderInfo> readers)
        {
            deviceIP = device_IP_addr;
            doorReaders = readers;
        }
    }
}
