/*
 * Serializable record of a link placed on a map: an ID, a display name, X and Y coordinates and a
 * map ID. It writes and reads all five values under fixed keys and otherwise offers plain get and
 * set methods with no validation.
 */
using System;
using System.Runtime.Serialization;

namespace LorlaTra.Map
{
    [Serializable()]
    public class MapLinkInfo : ISerializable
    {
        private string sLinkId;
        private string sLinkName;
        /// <summary>
        /// Plain fields named X and Y, unlike DeviceInfo, where X and Y are properties over iLocX
        /// and iLocY.
        /// </summary>
        private int X;
        private int Y;
        private string sMapId;

        public MapLinkInfo()
        {
        }

        /// <summary>
        /// Key names must match GetObjectData, and a missing key makes GetValue throw.
        /// </summary>
        public MapLinkInfo(SerializationInfo info, StreamingContext ctxt)
        {
            sLinkId = (string)info.GetValue("LinkId", typeof(string));
            sLinkName = (string)info.GetValue("LinkName", typeof(string));
            X = (int)info.GetValue("X", typeof(int));
            Y = (int)info.GetValue("Y", typeof(int));
            sMapId = (string)info.GetValue("MapId", typeof(string));
        }

        public void GetObjectData(SerializationInfo info, StreamingContext ctxt)
        {
            info.AddValue("LinkId", sLinkId);
            info.AddValue("LinkName", sLinkName);
            info.AddValue("X", X);
            info.AddValue("Y", Y);
            info.AddValue("MapId", sMapId);
        }

        public string getLinkId()
        {
            return sLinkId;
        }

        public string getLinkName()
        {
            return sLinkName;
        }

        public int getX()
        {
            return X;
        }

        public int getY()
        {
            return Y;
        }

        public string getMapId()
        {
            return sMapId;
        }

        public void setLinkId(string psLinkId)
        {
            sLinkId = psLinkId;
        }

        public void setLinkName(string psLinkName)
        {
            sLinkName = psLinkName;
        }

        public void setX(int pX)
        {
            X = pX;
        }

        public void setY(int pY)
        {
            Y = pY;
        }

        public void setMapId(string psMapId)
        {
            sMapId = psMapId;
        }

    }
}
