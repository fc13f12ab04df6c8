/*
 * Keeps a timestamp, a presence flag and thirty imageData slots, filled with new objects at
 * construction so each index is readable at once.
 */
using System;
using System.Collections;

namespace ValroRia
{

	public class secondData
	{
        private DateTime dtTime;
		private ArrayList alSecond ;
		private bool bSecDataPresent;

		public DateTime TIME
		{
			get
			{
				return dtTime;
			}
			set
			{
				dtTime = value;
			}
		}
		
		public bool SECDATAPRESENT
		{
			get
			{
				return bSecDataPresent;
			}
			set
			{
				bSecDataPresent = value;
			}
		}


		public secondData()
		{
			alSecond = new ArrayList(30);

			for(short i=0;i<30;i++)
			{
				imageData objImg = new imageData();
				alSecond.Add(objImg);
			}
		}
		
		public int ImgDataCount()
		{
			return alSecond.Count;
		}
		
		public void AddImageData(int position, imageData objImg)
		{
			// Replaces a slot, so the count stays thirty; an index outside 0 to 29 throws from
			// ArrayList.
			alSecond[position] = objImg;
		}
		
		public imageData getImageData(int piPosition)
		{
			if (piPosition >= 0 && piPosition < alSecond.Count)
			{
				return (imageData)alSecond[piPosition];
			}
			else
			{
				// Out-of-range positions, including negatives, give null instead of throwing.
				return null;
			}
		}

	}
}
