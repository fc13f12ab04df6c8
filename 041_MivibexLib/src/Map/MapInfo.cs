/*
 * Describes one map: an id, a caption, a background Image, a SortedList of CameraInfo keyed by
 * camera id, and a SortedList of links keyed by link id. All five are serialized under fixed keys.
 * isCameraPresent and getCamera share a null-and-Contains guard, so both work before any camera
 * list has been set.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;
using Mivibex.Lib.CamData;
using System.Drawing;

namespace Mivibex.Lib.Map
{
	/// <summary>
	/// Summary description for MapInfo.
	/// </summary>
	[Serializable]
	public class MapInfo : ISerializable
	{
		private string sMapIdentifier;
		private string sMapCaption;

		//BackgroundImage
		private Image imgMap;
		
		//[cameraid-CameraInfo]
		private SortedList slCameras;

		//[linkid-MapLinkInfo]
		private SortedList slMapLinks;


		/// <summary>
		/// Leaves the image and both lists null, so the lookup methods return false or null until
		/// setCameras runs.
		/// </summary>
		public MapInfo()
		{
		}

		public MapInfo(SerializationInfo info, StreamingContext ctxt)
		{
			this.sMapIdentifier	= (String)info.GetValue("MapIdentifier", typeof(string));
			this.sMapCaption	= (String)info.GetValue("MapCaption", typeof(string));
			// The background Image is read back from the serialized data along with the text
			// fields.
			this.imgMap			= (Image)info.GetValue("Map", typeof(Image));
			this.slCameras		= (SortedList)info.GetValue("Cameras", typeof(SortedList));
			this.slMapLinks		= (SortedList)info.GetValue("MapLinks", typeof(SortedList));
		}
		
		public void GetObjectData(SerializationInfo info, StreamingContext ctxt)
		{
			info.AddValue("MapIdentifier", this.sMapIdentifier);
			info.AddValue("MapCaption", this.sMapCaption);
			info.AddValue("Map", this.imgMap);
			info.AddValue("Cameras", this.slCameras);
			info.AddValue("MapLinks", this.slMapLinks);
		}

		public string getMapIdentifier()
		{
			return this.sMapIdentifier;
		}
		
		public string getMapCaption()
		{
			return this.sMapCaption;
		}

		public Image getMap()
		{
			return this.imgMap;
		}

		/// <summary>
		/// Returns the live list. A SortedList keeps its keys ordered by their comparer, not by
		/// insertion order.
		/// </summary>
		public SortedList getCameras()
		{
			return this.slCameras;
		}

		public SortedList getMapLinks()
		{
			return this.slMapLinks;
		}

		
		public void setMapIdentifier(String psMapIdentifier)
		{
			this.sMapIdentifier = psMapIdentifier;
		}
		
		public void setMapCaption(String psMapCaption)
		{
			this.sMapCaption = psMapCaption;
		}

		public void setMap(Image pimgMap)
		{
			this.imgMap = pimgMap;
		}

		public void setCameras(SortedList pslCameras)
		{
			this.slCameras = pslCameras;
		}

		public void setMapLinks(SortedList pslMapLink)
		{
			this.slMapLinks = pslMapLink;
		}


		public bool isCameraPresent(string psCameraId)
		{
			if((slCameras != null) && (slCameras.Contains(psCameraId)))
			{
				return(true);
			}

			return(false);
		}


		/// <summary>
		/// Cameras here are looked up by id string, whereas ServerInfo keys them by short index. A
		/// missing id or a null list gives null, and a null id makes SortedList.Contains throw
		/// ArgumentNullException.
		/// </summary>
		public CameraInfo getCamera(string psCameraId)
		{
			if((slCameras != null) && (slCameras.Contains(psCameraId)))
			{
				return ((CameraInfo)slCameras[psCameraId]);
			}

			return null;
		}
	}
}
