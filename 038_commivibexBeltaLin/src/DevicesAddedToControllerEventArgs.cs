/*
 * Event data raised when a DeviceController has been built for a device, carrying the controller
 * and the device IP.
 */
using System;

namespace com.mivibex.BeltaLin
{
    public class DevicesAddedToControllerEventArgs : EventArgs
    {
        public string deviceIP;
        public DeviceController deviceCtrl;

        public DevicesAddedToControllerEventArgs(string device_IP_addr, DeviceController devCtrl)
        {
            deviceIP = device_IP_addr;
            deviceCtrl = devCtrl;
        }
    }
}
