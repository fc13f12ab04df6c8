/*
 * Defines an Ax-tagged alert built on DeviceAlert, with serialization support through a
 * serialization constructor and a GetObjectData override.
 */
namespace Mivibex.Lib
{
    using System;
    using System.Runtime.Serialization;

    [Serializable]
    public class AxAlert : DeviceAlert
    {
        public AxAlert()
        {
            // Only this constructor sets the Ax tag; the deserialization constructor leaves
            // AlertType to the base.
            this.AlertType = Enum_AlertType.Ax;
        }

        /// <summary>
        /// The body is empty, so any values restored here are read by the DeviceAlert constructor.
        /// </summary>
        public AxAlert(SerializationInfo info, StreamingContext ctxt)
            : base(info, ctxt)
        {
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext ctxt)
        {
            // Each key must match the name used when reading, or restoring a saved alert fails.
            info.AddValue("ControllerName", this.sControllerName);
            info.AddValue("ControllerIP", this.sControllerIP);
            info.AddValue("ControllerMac", this.sControllerMac);
            info.AddValue("DeviceId", this.sDeviceId);
            info.AddValue("DeviceName", this.sDeviceName);
            info.AddValue("DeviceIndex", this.iDeviceIndex);
            info.AddValue("DbAlertId", this.sDbAlertId);
            info.AddValue("AlertId", this.iAlertId);
            info.AddValue("Description", this.sAlertDescription);
            info.AddValue("Category", this.sAlertCategory);
            info.AddValue("AlertTime", this.dtAlertTime);
            info.AddValue("Acknowledged", this.bAcknowledged);
            info.AddValue("AckTime", this.dtAckTime);
            // The type is saved as well, since deserialization does not run the parameterless
            // constructor.
            info.AddValue("AlertType", this.AlertType);
        }
    }
}
