/*
 * Records a link placed on a map at an X,Y position, with its own id and name and the id of the
 * map it refers to. All five values are serialized under fixed keys, and the deserialization
 * constructor reads them back under the same keys.
 */
using System;
using System.Runtime.Serialization;

namespace Mivibex.Lib.Map
{
	/// <summary>
	/// Summary description for MapLinkInfo.
	/// </summary>
	[Serializable]
	public class MapLinkInfo : ISerializable
	{
		private string sLinkId;
		private string sLinkName;
		/// <summary>
		/// X and Y are stored as given, with no bounds check.
		/// </summary>
		private int X;
		private int Y;
		/// <summary>
		/// Stored only as a string. Nothing here checks that any MapCollectionInfo actually
		/// contains this id.
		/// </summary>
		private string sMapId;

		public MapLinkInfo()
		{
		}

		/// <summary>
		/// GetValue throws SerializationException if any of the five keys is missing, so a new
		/// field needs a matching key in GetObjectData.
		/// </summary>
		public MapLinkInfo(SerializationInfo info, StreamingContext ctxt)
		{
			this.sLinkId	= (String)info.GetValue("LinkId", typeof(String));
			this.sLinkName	= (String)info.GetValue("LinkName", typeof(String));
			this.X			= (int)info.GetValue("X", typeof(int));
			this.Y			= (int)info.GetValue("Y", typeof(int));
			this.sMapId		= (String)info.GetValue("MapId", typeof(String));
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
			return this.sLinkId;
		}

		public string getLinkName()
		{
			return this.sLinkName;
		}

		public int getX()
		{
			return this.X;
		}
		
		public int getY()
		{
			return this.Y;
		}

		public string getMapId()
		{
			return this.sMapId;
		}


		public void setLinkId(string psLinkId)
		{
			this.sLinkId = psLinkId;
		}

		public void setLinkName(string psLinkName)
		{
			this.sLinkName = psLinkName;
		}

		public void setX(int pX)
		{
			this.X = pX;
		}
		
		public void setY(int pY)
		{
			this.Y = pY;
		}

		public void setMapId(string psMapId)
		{
			this.sMapId = psMapId;
		}
	}
}
