/*
 * Keeps 30 imageData slots plus a timestamp and a presence flag, and the constructor fills every
 * slot so that callers can replace entries by index.
 */
using System;
using System.Collections;

namespace com.mivibex.Download
{
  internal class secondData
  {
    private DateTime dtTime;
    private ArrayList alSecond;
    private bool bSecDataPresent;

    public DateTime TIME
    {
      get
      {
        return this.dtTime;
      }
      set
      {
        this.dtTime = value;
      }
    }

    public bool SECDATAPRESENT
    {
      get
      {
        return this.bSecDataPresent;
      }
      set
      {
        this.bSecDataPresent = value;
      }
    }

    public secondData()
    {
      // Each slot is prefilled because the ArrayList indexer setter used by AddImageData throws
      // for an index at or beyond Count.
      this.alSecond = new ArrayList(30);
      for (short index = 0; (int) index < 30; ++index)
      {
        imageData imageData = new imageData();
        this.alSecond.Add((object) imageData);
      }
    }

    public int ImgDataCount()
    {
      return this.alSecond.Count;
    }

    public void AddImageData(int position, imageData objImg)
    {
      this.alSecond[position] = (object) objImg;
    }

    public imageData getImageData(int piPosition)
    {
      // A position of 30 or above returns null, while a negative position still reaches the
      // indexer and throws.
      if (piPosition < this.alSecond.Count)
        return (imageData) this.alSecond[piPosition];
      return (imageData) null;
    }
  }
}
