using System;
using System.IO;
using System.Diagnostics;
using MelroVik;
using ValroRix;

namespace com.ImgVerify
{
	public class ImgVerify
	{

		private const string		FILE_SIGNATURE			= "VELNERIO";

		private const int			DATE_TIME_HIBIT			= unchecked((int)0x80000000);
		private const int			DATE_TIME_STRIP_HITBIT	= unchecked((int)0x7fffffff);

		private const int			LOW_DATE_TIME			= 115200;
		private const int			HIGH_DATE_TIME			= 2085724800;

		private const double		ONE_KILOBYTE			= 1024;
		private const double		ONE_MEGABYTE			= 1024 * 1024;
		private const double		ONE_GIGABYTE			= 1024 * 1024 * 1024;
		private const double		ONE_TERABYTE			= 1024 * 1024 * 1024 * ONE_KILOBYTE;

		private const string		KB_FMT					= " KB";
		private const string		MB_FMT					= " MB";
		private const string		GB_FMT					= " GB";
		private const string		TB_FMT					= " TB";

		private IVelnerioVDBStreamImp	mVDBStream				= null;
		
		private string			_filePath;
		private string			_fileName;
		private string			_fileSize;

		private int					lTimeZoneoffset_;
		private int					iNumVideoStreams_;
		private int					iNumAudioStreams_;
		private int					iNumTextStreams_;
		
		private string				csVideo_;
		private string				csAudio_;
		private string				csText_;
		private string				csSitename_;

		public ImgVerify()
		{
			lTimeZoneoffset_	= -2;
     
			mVDBStream = new VelnerioVDBStreamImpClass();
			csVideo_ = "Video";
			csAudio_ = "Audio";
			csText_  = "Text";
		}

		public bool Open(string filename)
		{
			bool result = false;
			try
			{
				if (File.Exists(filename))
				{
					//Format check
					StreamReader sr = new StreamReader(filename);
					String line = sr.ReadLine();
					sr.Close();

					if (false == line.Contains(FILE_SIGNATURE))
					{
        						return result;
					}
					mVDBStream.OpenFromFile(filename);

					if (mVDBStream.IsOpen > 0)
					{
						iNumVideoStreams_ = mVDBStream.GetNumStreams(Convert.ToInt32(VDBStreamTypes.eVDBVideoStream));
						iNumAudioStreams_ = mVDBStream.GetNumStreams(Convert.ToInt32(VDBStreamTypes.eVDBAudioStream));
						iNumTextStreams_  = mVDBStream.GetNumStreams(Convert.ToInt32(VDBStreamTypes.eVDBTextStream));
						mVDBStream.GetSiteName( ref csSitename_);
						getFileInfo(filename);
						result = true;
					}
				}
			}
			catch (System.IO.IOException ioe)
			{
#if DEBUG
				Debug.WriteLine(ioe.Message);
#endif
			}
			catch (NullReferenceException nre)
			{
#if DEBUG
				Debug.WriteLine(nre.Message);
#endif
			}
			catch (Exception e)
			{
#if DEBUG
				Debug.WriteLine(e.Message);
#endif
			}
			return result;
		}

		public  bool	FillItem(IncVerifyItem item, VDBStreamTypes eType, System.Int64 nStreamIndex)
		{
			String csDate = null;
			VelnerioVDBPositionClass posSave   = new VelnerioVDBPositionClass();
			VelnerioVDBPositionClass lastPos   = new VelnerioVDBPositionClass();
			VelnerioVDBPositionClass firstPos  = new VelnerioVDBPositionClass();
			VelnerioVDBStreamInfoClass StreamInfo = new VelnerioVDBStreamInfoClass();
			
			if (item == null) return false;

			try
			{
				mVDBStream.GetStreamInfo(Convert.ToInt32(nStreamIndex), (int)eType , StreamInfo);
			}
			catch(System.Runtime.InteropServices.COMException e)
			{
#if DEBUG
				Debug.WriteLine("GetStreamInfo failed: " + e.Message);
#endif
				return false;
			}

			short StrmNumber;
			int  StartDate;
			int  EndDate;

			StrmNumber = StreamInfo.Stream;
			StartDate=StreamInfo.StartDateTime;
			EndDate=StreamInfo.EndDateTime;

			String sname = null;	
			mVDBStream.GetName(System.Convert.ToInt32(StrmNumber), StreamInfo.StreamType,ref sname);
			item.Name = sname;

			if ((StartDate < LOW_DATE_TIME))
			{
#if DEBUG
				Debug.WriteLine("Start date too small: ", StartDate.ToString());
#endif
				return false;
			}
			if ((StartDate > HIGH_DATE_TIME))
			{
#if DEBUG
				Debug.WriteLine("Start date too large: ", StartDate.ToString());
#endif
				return false;
			}
			if ((EndDate < LOW_DATE_TIME))
			{
#if DEBUG
				Debug.WriteLine("End date too small: ", EndDate.ToString());
#endif
				return false;
			}
			if ((EndDate > HIGH_DATE_TIME))
			{
#if DEBUG
				Debug.WriteLine("End date too large: ", EndDate.ToString());
#endif
				return false;
			}

			//Set keypos 
			lastPos.SetPosition(-1, Convert.ToInt32(eType), StrmNumber, 0, 0); 

			try
			{
				//Get first pos
				mVDBStream.GetFirstPos(lastPos);

				//Set keypos to first keydata in image stream
				mVDBStream.FindFirstKeyPos(lastPos);
			}
			catch(System.Runtime.InteropServices.COMException e)
			{
#if DEBUG
				Debug.WriteLine("Getting keypos failed " + e.Message);
#endif
				return false;
			}

			//Save initial keypos
			posSave.SetTo(lastPos);
			firstPos.SetTo(lastPos);

			//Get next keypos
			mVDBStream.FindNextKeyPos(lastPos, posSave);
			
			try
			{
				//Find last keypos in image flle 
				mVDBStream.FindLastKeyPos(posSave);
				firstPos.SetTo(posSave);
			}
			catch(System.Runtime.InteropServices.COMException e)
			{
#if DEBUG
				Debug.WriteLine("Could not find last key pos " + e.Message);
#endif
			}
	
			int position = 0;
			try
			{
				while(true)
				{
					position++;
					firstPos.SetTo(posSave);
					mVDBStream.IncrementPos(posSave);
					firstPos.GetPosition(out _, out _, out _, out _, out int firstFrame);
					posSave.GetPosition(out _, out _, out _, out _, out int nextFrame);
					if (firstFrame==nextFrame) break;
				}
			}
			catch(System.Runtime.InteropServices.COMException)
			{
#if DEBUG
				Debug.WriteLine("Fillitem - exited out of while loop");
#endif
			}
		
	
			if (lTimeZoneoffset_ == -2)
			{
				if (eType == VDBStreamTypes.eVDBVideoStream)
				{
					VelnerioVDBImageInfoClass imageinfo = new VelnerioVDBImageInfoClass();
					mVDBStream.GetInfo(lastPos, imageinfo);
					imageinfo.GetInfo(out _, out _, out _, out _, out lTimeZoneoffset_, out _);
				}
			}

			item.Frames=mVDBStream.CountFramesForStreams((int)eType,(1<<StrmNumber) ,lastPos,firstPos).ToString();


			if (((lTimeZoneoffset_) & DATE_TIME_HIBIT) < 0)
			{
				if (0 == ((StartDate & DATE_TIME_HIBIT)))
				{
					StartDate |= DATE_TIME_HIBIT;
				}

				if (0 == ((EndDate & DATE_TIME_HIBIT)))
				{
					EndDate |= DATE_TIME_HIBIT;
				}
			}

			var dt = new VelnerioDateTimeClass();
			dt.FormatRemote24HourDateTime(StartDate, lTimeZoneoffset_, out csDate);
			
			item.StartDate = DateTime.Parse(csDate);
			item.StartDate = item.StartDate.AddMilliseconds(GetHundreds(eType, lastPos) * 10);

			dt.FormatRemote24HourDateTime(EndDate, lTimeZoneoffset_, out csDate);

			item.EndDate = DateTime.Parse(csDate);
			item.EndDate = item.EndDate.AddMilliseconds(GetHundreds(eType, firstPos) * 10);

			if (eType == VDBStreamTypes.eVDBVideoStream)
			{
				item.Type = csVideo_;
			}
			else if (eType == VDBStreamTypes.eVDBAudioStream)
			{
				item.Type = csAudio_;
			}
			else if (eType == VDBStreamTypes.eVDBTextStream)
			{
				item.Type = csText_;
			}
			long streamNumber = nStreamIndex + 1;
			item.Type += " " + streamNumber.ToString("D2");

			return true;
		}

		public void Close()
		{
			if (IsOpen()) 
				mVDBStream.Close();
		}

		private short GetHundreds(VDBStreamTypes eType, VelnerioVDBPositionClass pos)
		{
			short hundreds = 0;
			switch (eType)
			{
				case VDBStreamTypes.eVDBVideoStream:
					VelnerioVDBImageInfoClass vinfo = new VelnerioVDBImageInfoClass();
					mVDBStream.GetInfo(pos, vinfo);
					vinfo.GetInfo(out _, out _, out _, out hundreds, out _, out _);
					break;
				case VDBStreamTypes.eVDBAudioStream:
					VelnerioVDBAudioInfoClass ainfo = new VelnerioVDBAudioInfoClass();
					mVDBStream.GetInfo(pos, ainfo);
					hundreds = ainfo.Hundredths;
					break;
				case VDBStreamTypes.eVDBTextStream:
					VelnerioVDBTextInfoClass tinfo = new VelnerioVDBTextInfoClass();
					mVDBStream.GetInfo(pos, tinfo);
					hundreds = tinfo.Hundredths;
					break;
				default:
					#if DEBUG
					Debug.WriteLine("Warning: Stream type not recognized");
					#endif
					break;
			}
			return hundreds;
		}

		private  bool IsValid()
		{
			return(true);
		}

		private  bool IsOpen()
		{
			if (mVDBStream != null) return (mVDBStream.IsOpen > 0 );
			return false;
		}

		private void getFileInfo(String fileName)
		{
			FileInfo fInfo = new FileInfo(fileName);
			_fileName = fInfo.Name;
			_filePath = fInfo.DirectoryName;
			
			double temp = 0;
			String newFormat = "F2";
			if (fInfo.Length >= ImgVerify.ONE_TERABYTE)
			{
				temp = fInfo.Length / ImgVerify.ONE_TERABYTE;
				_fileSize = temp.ToString(newFormat) + ImgVerify.TB_FMT;
				return;
			}
			if (fInfo.Length >= ImgVerify.ONE_GIGABYTE)
			{
				temp = fInfo.Length / ImgVerify.ONE_GIGABYTE;
				_fileSize = temp.ToString(newFormat) + ImgVerify.GB_FMT;
				return;
			}
			if (fInfo.Length >= ImgVerify.ONE_MEGABYTE)
			{
				temp = fInfo.Length / ImgVerify.ONE_MEGABYTE;
				_fileSize = temp.ToString(newFormat) + ImgVerify.MB_FMT;
				return;
			}
			//less than 1 meg
			temp = fInfo.Length / ImgVerify.ONE_KILOBYTE;
			_fileSize = temp.ToString(newFormat) + ImgVerify.KB_FMT;
		}

		public String FilePath
		{
			get { return _filePath;}
		}

		public String FileName
		{
			get { return _fileName;}
		}

		public String FileSize
		{
			get { return _fileSize;}
		}

		public String SiteName
		{
			get { return csSitename_; }
			set { csSitename_ = value; }
		}

		public String VideoStr
		{
			get { return csVideo_; }
			set { csVideo_ = value; }
		}

		public String AudioStr
		{
			get { return csAudio_; }
			set { csAudio_ = value; }
		}

		public String TextStr
		{
			get { return csText_; }
			set { csText_ = value; }
		}

		public int NumVideoStreams
		{
			get { return iNumVideoStreams_; }
		}

		public int NumAudioStreams
		{
			get { return iNumAudioStreams_; }
		}

		public int NumTextStreams
		{
			get { return iNumTextStreams_; }
		}

    }
}
