/*
 * Pairs a primary camera and a door reader, held by the base as source and target, with a list of
 * secondary cameras. Equality starts from the base check of the two device IDs, then requires both
 * secondary lists to hold the same set of non-empty camera IDs in any order.
 */
using System;
using System.Collections.Generic;

namespace LorlaTra.CamData
{
    [Serializable()]
    public class CameraDoorReaderAssocInfo : DeviceAssocInfo
    {
        private List<CameraInfo> _lSecondaryCams;

        public CameraDoorReaderAssocInfo()
        {
        }

        public CameraDoorReaderAssocInfo(CameraInfo primaryCam, List<CameraInfo> secondaryCams, DoorReaderInfo doorReader)
            : base(primaryCam, doorReader)
        {
            lSecondaryCams = secondaryCams;
        }

        public override bool Equals(object obj)
        {
            //First check for the base variables
            if (!base.Equals(obj))
                return false;

            //Check for downcast
            CameraDoorReaderAssocInfo assocInfo = obj as CameraDoorReaderAssocInfo;
            if (assocInfo == null)
                return false;

            return isSecondaryCamsListEqual(assocInfo.lSecondaryCams);
        }

        public List<CameraInfo> lSecondaryCams
        {
            get { return _lSecondaryCams; }
            set { _lSecondaryCams = value; }
        }

        private bool isSecondaryCamsListEqual(List<CameraInfo> lSecCam)
        {
            // Lists of unequal length never match, so a null or differently sized list fails
            // before any IDs are compared.
            if ((lSecCam == null) || (lSecCam.Count != lSecondaryCams.Count))
                return false;

            System.Collections.Hashtable htSecCamList = new System.Collections.Hashtable();
            foreach (CameraInfo cam in lSecCam)
            {
                if (!(String.IsNullOrEmpty(cam.DeviceId)))
                    htSecCamList.Add(cam.DeviceId, "");
            }

            // IDs become Hashtable keys, so two cameras in one list with the same non-empty ID
            // make Add throw, while cameras with a null or empty ID are skipped.
            System.Collections.Hashtable htList = new System.Collections.Hashtable();
            foreach (CameraInfo cam in lSecondaryCams)
            {
                if (!(String.IsNullOrEmpty(cam.DeviceId)))
                    htList.Add(cam.DeviceId, "");
            }

            // Skipped empty IDs can make the key counts differ even when the list lengths agree:
            // [A, B] against [A, ""] gives 2 and 1 keys and fails here, while [A, B] against [B,
            // A] passes both count checks and the lookup below.
            if (htSecCamList.Count != htList.Count)
                return false;

            foreach (System.Collections.DictionaryEntry entry in htSecCamList)
            {
                if (!(htList.ContainsKey(entry.Key.ToString())))
                    return false;
            }

            return true;
        }
    }
}
