using System;
using System.Collections;
using System.Runtime.Serialization;

using LorlaTra.CamData;

namespace LorlaTra.Map
{
    // ********************************************
    //
    // Class: MapCollectionInfo
    //
    // This is the class added for having map linking
    // display on the client UI by having the mapId
    // as the key and the individual MapInfo contains
    // all the information of a unique map
    //
    // ********************************************

    [Serializable()]
    public class MapCollectionInfo : ISerializable
    {
        private string sMainMapId;
        private Hashtable htMapList;

        // ********************************************
        //
        // Method: Constructor
        //
        // This the default constructor of the MapCollectionInfo
        //
        // ********************************************
        public MapCollectionInfo()
        {
        }

        /// <summary>
        /// The Hashtable is restored as one object graph, so every MapInfo in it must itself be
        /// serializable.
        /// </summary>
        public MapCollectionInfo(SerializationInfo info, StreamingContext ctxt)
        {
            sMainMapId = (string)info.GetValue("MainMapId", typeof(string));
            htMapList = (Hashtable)info.GetValue("MapList", typeof(Hashtable));
        }

        public void GetObjectData(SerializationInfo info, StreamingContext ctxt)
        {
            info.AddValue("MainMapId", sMainMapId);
            info.AddValue("MapList", htMapList);
        }

        public string getMainMapId()
        {
            return sMainMapId;
        }

        public Hashtable getMapList()
        {
            return htMapList;
        }

        public void setMainMapId(string psMapId)
        {
            sMainMapId = psMapId;
        }

        public void setMapList(Hashtable phtMapList)
        {
            htMapList = phtMapList;
        }

        /// <summary>
        /// Returns false when the list was never set, so callers need no null check.
        /// </summary>
        public bool isMapPresent(string psMapId)
        {
            if (htMapList == null || !htMapList.Contains(psMapId))
                return false;
            return true;
        }

    }
}
