/*
 * Abstract pairing of a source and a target device, with equality decided only by their two device
 * IDs. Both devices can be set through the constructor or through the properties.
 */
using System;

namespace LorlaTra.CamData
{
    [Serializable()]
    public abstract class DeviceAssocInfo
    {
        private DeviceInfo _srcDevice;
        private DeviceInfo _targetDevice;

        public DeviceAssocInfo()
        {
        }

        public DeviceAssocInfo(DeviceInfo src, DeviceInfo target)
        {
            srcDevice = src;
            targetDevice = target;
        }

        /// <summary>
        /// Returns true only when both source IDs and both target IDs are equal as strings. The
        /// other object's devices must be non-null, and this object's own source, target and their
        /// IDs must be set for the comparison to run.
        /// </summary>
        public override bool Equals(object obj)
        {
            //Check for null
            if (obj == null)
                return false;

            //Check for downcast
            DeviceAssocInfo assocInfo = obj as DeviceAssocInfo;
            if (assocInfo == null)
                return false;

            //Check if both source and target camera info are not present
            if ((assocInfo.srcDevice == null) ||
                (assocInfo.targetDevice == null))
                return false;

            //Check if source and target camera ids are same
            if (srcDevice.DeviceId.Equals(assocInfo.srcDevice.DeviceId) &&
                targetDevice.DeviceId.Equals(assocInfo.targetDevice.DeviceId))
                return true;

            return false;
        }

        /// <summary>
        /// Shows just the source device ID.
        /// </summary>
        public override string ToString()
        {
            return srcDevice.DeviceId;
        }

        public DeviceInfo srcDevice
        {
            get { return _srcDevice; }
            set { _srcDevice = value; }
        }

        public DeviceInfo targetDevice
        {
            get { return _targetDevice; }
            set { _targetDevice = value; }
        }
    }
}
