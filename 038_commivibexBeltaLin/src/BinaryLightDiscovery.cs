/*
 * Watches for one UPnP device type and passes arrivals and departures on to its own subscribers.
 * Start builds a single smart control point whose callbacks, OnAddSink and OnRemoveSink, fire
 * AddEvent and RemoveEvent with this object as the sender. ReScan and ForceDisposeDevice need
 * Start to have run first.
 */
using System.Diagnostics;

using Intel.UPNP;

namespace com.mivibex.BeltaLin
{
    public class BinaryLightDiscovery
    {
        public delegate void DiscoveryHandler(BinaryLightDiscovery sender, UPnPDevice dev);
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

        UPnPSmartControlPoint scp;
        Intel.Utilities.WeakEvent AddEvent = new Intel.Utilities.WeakEvent();
        Intel.Utilities.WeakEvent RemoveEvent = new Intel.Utilities.WeakEvent();
        public BinaryLightDiscovery()
        {
        }
        public void Start()
        {
            // This device type string decides which devices reach OnAddSink.
            scp = new UPnPSmartControlPoint(new UPnPSmartControlPoint.DeviceHandler(OnAddSink), null, "urn:schemas-upnp-org:device:BinaryLight:1");
            scp.OnRemovedDevice += new UPnPSmartControlPoint.DeviceHandler(OnRemoveSink);
        }
        public void ReScan()
        {
            scp.Rescan();
        }
        /// <summary>
        /// Recurses up ParentDevice until it reaches the root and disposes only the root.
        /// Exceptions from the control point are not caught and pass to the caller.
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
                scp.ForceDisposeDevice(dev);
            }
        }

        void OnAddSink(UPnPSmartControlPoint sender, UPnPDevice d)
        {
            // Written through Debug, so builds without the DEBUG symbol drop this call.
            Debug.WriteLine("Received event");
            AddEvent.Fire(this, d);
        }
        void OnRemoveSink(UPnPSmartControlPoint sender, UPnPDevice d)
        {
            RemoveEvent.Fire(this, d);
        }
    }
}
