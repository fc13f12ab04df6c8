using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Net;
using System.Runtime.InteropServices;
using System.Text;

namespace ValroRia
{
	/// <summary>
	/// Searches a camera's recording on the NVR for the seconds in which the chosen grid cells change, and
	/// gives them back as time spans. The recording is fetched a minute at a time as a multipart JPEG stream
	/// (/vz-cgi/downloadRecording), a second of frames in a secondData. Each frame is scaled to the search
	/// size and its chosen cells are compared with the frame before (motion) or with the first frame of the
	/// search (object). A span is a run of recorded seconds in which some chosen cell changed.
	/// </summary>
	public class QuickSearch
	{
		/// <summary>Pixels of a grid cell on the search frame: the cells of the search grid, which shows the snapshot at the search size.</summary>
		private const int CELLSIZE = 20;
		/// <summary>A sampled byte that differs by more than this has changed.</summary>
		private const int BYTECHANGE = 40;
		/// <summary>A cell has changed when one in this many of its sampled bytes has.</summary>
		private const int CELLCHANGE = 20;
		/// <summary>Frames a second fetched from the recording.</summary>
		private const int FRAMESPERSEC = 2;

		private string mstrZerverIP;
		private int miCamIndex;
		private string mstrCameraName;
		private string mstrUserName;
		private string mstrPassword;
		private int miWidth;
		private int miHeight;
		private bool mbSearchForMotion;
		private int[] miSearchGrid = new int[0];
		private long mlVZTimeOffset;
		private bool mbAddVZOffset = true;

		private readonly ArrayList malRecords = new ArrayList();
		private DateTime mdtSpanStart, mdtSpanEnd;
		private bool mbSpanOpen;
		private byte[] mbytReference;
		private volatile bool mbStopped;
		private HttpWebRequest mRequest;

		public void init(string pstrZerverIP, int piCamIndex, string pstrCameraName, string pstrUserName, string pstrPassword,
			int piWidth, int piHeight, bool pbSearchForMotion)
		{
			mstrZerverIP = pstrZerverIP;
			miCamIndex = piCamIndex;
			mstrCameraName = pstrCameraName;
			mstrUserName = pstrUserName;
			mstrPassword = pstrPassword;
			miWidth = piWidth;
			miHeight = piHeight;
			mbSearchForMotion = pbSearchForMotion;
		}

		/// <summary>The chosen cells, numbered as the grid numbers them: row by row from the bottom row, left to right.</summary>
		public void setSearchGrid(int[] piCells)
		{
			miSearchGrid = piCells ?? new int[0];
		}

		/// <summary>The NVR's clock runs this far from the caller's, later when pbAdd is true; the spans come back in the caller's time.</summary>
		public void setVZTimeOffset(long plOffsetInTicks, bool pbAdd)
		{
			mlVZTimeOffset = plOffsetInTicks;
			mbAddVZOffset = pbAdd;
		}

		/// <summary>Searches from the start to the end time; numPixels is the step between the bytes compared in a cell.</summary>
		public DateTime[][] searchVideo(int piStartYear, int piStartMonth, int piStartDay, int piStartHour, int piStartMin, int piStartSec,
			int piEndYear, int piEndMonth, int piEndDay, int piEndHour, int piEndMin, int piEndSec, int numPixels)
		{
			long offset = mlVZTimeOffset > 0 ? mlVZTimeOffset * (mbAddVZOffset ? 1 : -1) : 0;
			DateTime position = new DateTime(piStartYear, piStartMonth, piStartDay, piStartHour, piStartMin, piStartSec).AddTicks(offset);
			DateTime end = new DateTime(piEndYear, piEndMonth, piEndDay, piEndHour, piEndMin, piEndSec).AddTicks(offset);
			mbStopped = false;
			while (!mbStopped && position < end)
			{
				DateTime minute = position.AddTicks(-(position.Ticks % TimeSpan.TicksPerMinute));
				DateTime chunkEnd = minute.AddMinutes(1) < end ? minute.AddMinutes(1) : end;
				searchMinute(minute, position.Second, (int)(chunkEnd - minute).TotalSeconds - 1, Math.Max(1, numPixels), offset);
				position = chunkEnd;
			}
			return stopSearchAndFormat();
		}

		/// <summary>Stops the search and gives the spans found so far, a span still open ending at its last changed second.</summary>
		public DateTime[][] stopSearchAndFormat()
		{
			mbStopped = true;
			HttpWebRequest request = mRequest;
			if (request != null) request.Abort();
			lock (malRecords)
			{
				closeSpan();
				DateTime[][] records = new DateTime[malRecords.Count][];
				malRecords.CopyTo(records);
				return records;
			}
		}

		private void searchMinute(DateTime pdtMinute, int piStartSec, int piEndSec, int piStep, long plOffset)
		{
			HttpWebRequest request = (HttpWebRequest)WebRequest.Create(PelneMex.CommonLib.ProtocolPrefix + mstrZerverIP
				+ "/vz-cgi/downloadRecording?camIndex=" + miCamIndex + "&year=" + pdtMinute.Year + "&month=" + pdtMinute.Month
				+ "&day=" + pdtMinute.Day + "&hour=" + pdtMinute.Hour + "&minute=" + pdtMinute.Minute + "&startSec=" + piStartSec
				+ "&endSec=" + piEndSec + "&fpsLimit=" + FRAMESPERSEC);
			request.Headers["Authorization"] = "Basic " + Convert.ToBase64String(Encoding.ASCII.GetBytes(mstrUserName + ":" + mstrPassword));
			request.Timeout = 60000;
			mRequest = request;
			try
			{
				using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
				using (Stream stream = response.GetResponseStream())
				{
					secondData second = null;
					imageData image;
					while ((image = readImage(stream)) != null)
					{
						if (second != null && second.TIME != image.TIME) searchSecond(second, piStep, plOffset);
						if (second == null || second.TIME != image.TIME) second = new secondData { TIME = image.TIME };
						second.AddImageData(int.Parse(image.SEQUENCE) % second.ImgDataCount(), image);
						second.SECDATAPRESENT = true;
					}
					if (second != null) searchSecond(second, piStep, plOffset);
				}
			}
			catch (WebException)
			{
				// No recording in this minute (or the search was stopped): a span does not run across it.
				lock (malRecords) closeSpan();
			}
			finally { mRequest = null; }
		}

		/// <summary>The next part of the multipart stream, its time, sequence and copies from its Pragma; null at the closing boundary.</summary>
		private static imageData readImage(Stream stream)
		{
			string line, pragma = null;
			int length = -1;
			do line = readLine(stream); while (line != null && line.Length == 0);
			for (; !string.IsNullOrEmpty(line); line = readLine(stream))
			{
				if (line.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase)) length = int.Parse(line.Substring(15).Trim());
				else if (line.StartsWith("Pragma:", StringComparison.OrdinalIgnoreCase)) pragma = line.Substring(7).Trim();
			}
			if (length < 0 || pragma == null) return null;
			imageData image = new imageData { IMAGEBYTES = new byte[length] };
			for (int read = 0, n; read < length; read += n)
				if ((n = stream.Read(image.IMAGEBYTES, read, length - read)) <= 0) throw new IOException("Recording stream ended inside a frame");
			string[] info = pragma.Split(';');
			image.TIME = DateTime.Parse(info[0], CultureInfo.InvariantCulture);
			image.SEQUENCE = info[1];
			image.COPIES = int.Parse(info[2]);
			return image;
		}

		private static string readLine(Stream stream)
		{
			StringBuilder sb = new StringBuilder();
			int b;
			while ((b = stream.ReadByte()) >= 0 && b != '\n') if (b != '\r') sb.Append((char)b);
			return b < 0 && sb.Length == 0 ? null : sb.ToString();
		}

		/// <summary>A second with a change in a chosen cell opens or extends the span; a second without closes it.</summary>
		private void searchSecond(secondData second, int piStep, long plOffset)
		{
			bool changed = false;
			for (int i = 0; i < second.ImgDataCount(); i++)
			{
				imageData image = second.getImageData(i);
				if (image.IMAGEBYTES == null) continue;
				byte[] frame = decode(image.IMAGEBYTES);
				if (mbytReference != null && cellsChanged(mbytReference, frame, piStep)) changed = true;
				if (mbSearchForMotion || mbytReference == null) mbytReference = frame;
			}
			DateTime time = second.TIME.AddTicks(-plOffset);
			lock (malRecords)
			{
				if (!changed) { closeSpan(); return; }
				if (!mbSpanOpen) { mdtSpanStart = time; mbSpanOpen = true; }
				mdtSpanEnd = time;
			}
		}

		private void closeSpan()
		{
			if (mbSpanOpen) malRecords.Add(new DateTime[] { mdtSpanStart, mdtSpanEnd });
			mbSpanOpen = false;
		}

		/// <summary>The frame at the search size, 3 bytes a pixel, rows top down.</summary>
		private byte[] decode(byte[] pbytJpeg)
		{
			using (MemoryStream ms = new MemoryStream(pbytJpeg))
			using (Image jpeg = Image.FromStream(ms))
			using (Bitmap bmp = new Bitmap(miWidth, miHeight, PixelFormat.Format24bppRgb))
			{
				using (Graphics g = Graphics.FromImage(bmp)) g.DrawImage(jpeg, 0, 0, miWidth, miHeight);
				BitmapData data = bmp.LockBits(new Rectangle(0, 0, miWidth, miHeight), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
				try
				{
					byte[] bytes = new byte[miWidth * 3 * miHeight];
					for (int y = 0; y < miHeight; y++) Marshal.Copy(data.Scan0 + y * data.Stride, bytes, y * miWidth * 3, miWidth * 3);
					return bytes;
				}
				finally { bmp.UnlockBits(data); }
			}
		}

		private bool cellsChanged(byte[] pbytBefore, byte[] pbytAfter, int piStep)
		{
			int columns = miWidth / CELLSIZE, rows = miHeight / CELLSIZE;
			foreach (int cell in miSearchGrid)
			{
				int top = (rows - 1 - cell / columns) * CELLSIZE, left = cell % columns * CELLSIZE;
				if (cell < 0 || top < 0) continue;
				int samples = 0, changes = 0;
				for (int y = top; y < top + CELLSIZE; y++)
					for (int x = left * 3; x < (left + CELLSIZE) * 3; x += piStep)
					{
						int i = y * miWidth * 3 + x;
						samples++;
						if (Math.Abs(pbytBefore[i] - pbytAfter[i]) > BYTECHANGE) changes++;
					}
				if (changes * CELLCHANGE >= samples) return true;
			}
			return false;
		}
	}
}
