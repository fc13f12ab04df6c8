/*
 * Keeps the id of the main map and a Hashtable of maps keyed by map id, serializes both under
 * fixed keys, and offers a presence check that tolerates a missing table.
 */
using System;
using System.Runtime.Serialization;
using System.Collections;
using Mivibex.Lib.CamData;

namespace Mivibex.Lib.Map
{
	/// <summary>
	/// Summary description for MapCollectionInfo.
	/// </summary>
	[Serializable]
	public class MapCollectionInfo : ISerializable
	{
		private string sMainMapId;
		private Hashtable htMapList;


		/// <summary>
		/// Leaves htMapList null until setMapList runs, so getMapList returns null and isMapPresent
		/// returns false until then.
		/// </summary>
		public MapCollectionInfo()
		{
		}

		public MapCollectionInfo(SerializationInfo info, StreamingContext ctxt)
		{
			this.sMainMapId	= (String)info.GetValue("MainMapId", typeof(String));
			this.htMapList		= (Hashtable)info.GetValue("MapList", typeof(Hashtable));
		}

		public void GetObjectData(SerializationInfo info, StreamingContext ctxt)
		{
			info.AddValue("MainMapId", this.sMainMapId);
			info.AddValue("MapList", this.htMapList);
		}

		public string getMainMapId()
		{
			return this.sMainMapId;
		}

		public Hashtable getMapList()
		{
			return this.htMapList;
		}


		public void setMainMapId(string psMapId)
		{
			this.sMainMapId = psMapId;
		}

		public void setMapList(Hashtable phtMapList)
		{
			this.htMapList = phtMapList;
		}

		/// <summary>
		/// Returns false when the table is null or lacks the key. A null psMapId makes
		/// Hashtable.Contains throw ArgumentNullException.
		/// </summary>
		public bool isMapPresent(string psMapId)
		{
			if((htMapList != null) && (htMapList.Contains(psMapId)))
			{
				return true;
			}

			return false;
		}
	}
}
