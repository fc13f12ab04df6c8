/*
 * Holds one map: an identifier, a caption, a background Image, a SortedList of devices and a
 * SortedList of map links. Serialization writes all five values, the image included, under fixed
 * keys that the deserialization constructor reads back. Camera lookups treat the device list as
 * keyed by camera ID string and return null or false when it is unset.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Drawing;

using LorlaTra.CamData;

namespace LorlaTra.Map
{
    [Serializable()]
    public class MapInfo : ISerializable
    {
        private string sMapIdentifier;
        private string sMapCaption;

        private Image imgMap;
        /// <summary>
        /// Keyed by camera ID, as isCameraPresent and getCamera use it; as a SortedList it keeps
        /// its entries ordered by key.
        /// </summary>
        private SortedList slDevices;
        private SortedList slMapLinks;

        public MapInfo()
        {
        }

        /// <summary>
        /// Used by the formatter. GetValue throws if a key is missing, so the key names must match
        /// GetObjectData.
        /// </summary>
        public MapInfo(SerializationInfo info, StreamingContext ctxt)
        {
            sMapIdentifier = (string)info.GetValue("MapIdentifier", typeof(string));
            sMapCaption = (string)info.GetValue("MapCaption", typeof(string));
            imgMap = (Image)info.GetValue("Map", typeof(Image));
            slDevices = (SortedList)info.GetValue("Devices", typeof(SortedList));
            slMapLinks = (SortedList)info.GetValue("MapLinks", typeof(SortedList));
        }

        public void GetObjectData(SerializationInfo info, StreamingContext ctxt)
        {
            info.AddValue("MapIdentifier", sMapIdentifier);
            info.AddValue("MapCaption", sMapCaption);
            info.AddValue("Map", imgMap);
            info.AddValue("Devices", slDevices);
            info.AddValue("MapLinks", slMapLinks);
        }

        public string getMapIdentifier()
        {
            return sMapIdentifier;
        }

        public string getMapCaption()
        {
            return sMapCaption;
        }

        public Image getMap()
        {
            return imgMap;
        }

        public SortedList getDevices()
        {
            return slDevices;
        }

        public SortedList getMapLinks()
        {
            return slMapLinks;
        }

        public void setMapIdentifier(string psMapIdentifier)
        {
            sMapIdentifier = psMapIdentifier;
        }

        public void setMapCaption(string psMapCaption)
        {
            sMapCaption = psMapCaption;
        }

        public void setMap(Image pimgMap)
        {
            imgMap = pimgMap;
        }

        public void setDevices(SortedList pslDevices)
        {
            slDevices = pslDevices;
        }

        public void setMapLinks(SortedList pslMapLink)
        {
            slMapLinks = pslMapLink;
        }

        /// <summary>
        /// False when the list is unset or holds no such key; a null ID makes SortedList.Contains
        /// throw.
        /// </summary>
        public bool isCameraPresent(string psCameraId)
        {
            if (slDevices != null && slDevices.Contains(psCameraId))
                return true;
            return false;
        }

        /// <summary>
        /// Checks for the key before indexing, then casts the stored value to CameraInfo, which
        /// throws if the entry under that ID is another device type.
        /// </summary>
        public CameraInfo getCamera(string psCameraId)
        {
            CameraInfo objCameraInfo = null;

            if (slDevices != null && slDevices.Contains(psCameraId))
            {
                objCameraInfo = (CameraInfo)slDevices[psCameraId];
                return objCameraInfo;
            }
            return null;
        }
    }
}
