/*
 * Groups one discovered UPnP device with its access-control services, its online door readers and
 * the reader limit for its model.
 */
using System.Collections.Generic;
using Intel.UPNP;

namespace com.mivibex.BeltaLin
{
    public class DeviceController
    {
        public UPnPDevice device;
        public List<CpAccessControl> serviceList;
        public List<DoorReaderInfo> doorReaders;
        public int maxDoorReadersSupported;
    }
}
