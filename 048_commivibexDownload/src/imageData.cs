/*
 * Holds one image as raw bytes together with a timestamp, a sequence string and a copy count, each
 * exposed through a plain get/set property with no checks or defaults beyond the field types.
 */
using System;

namespace com.mivibex.Download
{
  internal class imageData
  {
    private byte[] imgData;
    private DateTime dtTime;
    private string strSequence;
    private int iCopies;

    /// <summary>
    /// Getter and setter pass the array reference through, so later changes to its bytes are seen
    /// by every holder.
    /// </summary>
    public byte[] IMAGEBYTES
    {
      get
      {
        return this.imgData;
      }
      set
      {
        this.imgData = value;
      }
    }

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

    public string SEQUENCE
    {
      get
      {
        return this.strSequence;
      }
      set
      {
        this.strSequence = value;
      }
    }

    public int COPIES
    {
      get
      {
        return this.iCopies;
      }
      set
      {
        this.iCopies = value;
      }
    }
  }
}
