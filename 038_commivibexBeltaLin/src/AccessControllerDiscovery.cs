/*
 * Watches the network for two UPnP device types at once and passes every arrival and departure on
 * to its own subscribers. Start creates one smart control point per device type string. Both
 * control points call back into OnAddSink and OnRemoveSink, which fire AddEvent and RemoveEvent
 * with this object as the sender. Start must run before ReScan or ForceDisposeDevice, because
 * those use the control points that Start creates.
 */
using System;
using Intel.UPNP;

namespace com.mivibex.BeltaLin
{
    public class AccessControllerDiscovery
    {
        public delegate void DiscoveryHandler(AccessControllerDiscovery sender, UPnPDevice dev);
        /// <summary>
        /// Handlers are stored in AddEvent rather than in a delegate field, so they are reached
        /// only through its Fire call in OnAddSink.
        /// </summary>
        public event DiscoveryHandler OnAddedDevice
        {
            add
            {
                AddEvent.Register(value);
            }
            remove
            {
                AddEvent.UnRegister(value);
            }
        }
        public event DiscoveryHandler OnRemovedDevice
        {
            add
            {
                RemoveEvent.Register(value);
            }
            remove
            {
                RemoveEvent.UnRegister(value);
            }
        }

        UPnPSmartControlPoint scp200;
        UPnPSmartControlPoint scp400;
        Intel.Utilities.WeakEvent AddEvent = new Intel.Utilities.WeakEvent();
        Intel.Utilities.WeakEvent RemoveEvent = new Intel.Utilities.WeakEvent();

        private string deviceURN_200 = "urn:schemas-upnp-org:device:BinaryLight:1";
        private string deviceURN_400 = "urn:schemas-upnp-org:device:Basic:1";

        public AccessControllerDiscovery()
        {
        }
        public void Start()
        {
            // OnAddSink is passed as the add callback, and the middle argument is left null.
            scp200 = new UPnPSmartControlPoint(new UPnPSmartControlPoint.DeviceHandler(OnAddSink), null, deviceURN_200);
            scp400 = new UPnPSmartControlPoint(new UPnPSmartControlPoint.DeviceHandler(OnAddSink), null, deviceURN_400);

            scp200.OnRemovedDevice += new UPnPSmartControlPoint.DeviceHandler(OnRemoveSink);
            scp400.OnRemovedDevice += new UPnPSmartControlPoint.DeviceHandler(OnRemoveSink);

        }
        public void ReScan()
        {
            scp200.Rescan();
            scp400.Rescan();
        }
        /// <summary>
        /// Climbs the ParentDevice links until it reaches a device with no parent, then disposes
        /// only that root. For a device nested two levels deep, two recursive calls pass the root
        /// on.
        /// </summary>
        public void ForceDisposeDevice(UPnPDevice dev)
        {
            if (dev.ParentDevice != null)
            {
                // If this is a child device, make sure that we dispose the parent as well.
                ForceDisposeDevice(dev.ParentDevice);
            }
            else
            {
                // Both control points are told to dispose the device. Any exception is caught and
                // ignored, and one thrown by the first call skips the second.
                try
                {
                    scp200.ForceDisposeDevice(dev);
                    scp400.ForceDisposeDevice(dev);
                }
                catch(Exception) { }
            }
        }

        /// <summary>
        /// The control point passed in is dropped, and subscribers receive this object as the
        /// sender.
        /// </summary>
        void OnAddSink(UPnPSmartControlPoint sender, UPnPDevice d)
        {
            AddEvent.Fire(this, d);
        }
        void OnRemoveSink(UPnPSmartControlPoint sender, UPnPDevice d)
        {
            RemoveEvent.Fire(this, d);
        }
    }
}
