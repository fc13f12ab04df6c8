/*
 * Declares shared parts of a playback user control: a data folder path, a pan/tilt/zoom type enum,
 * event and callback delegate types, a display/value pair class, a packed bitmap file header, and
 * the redraw routine. refreshCurrentImage reads the digital zoom rectangle and zoom value fields,
 * copies the matching region of mBMImageBuffer, and stretches it over the draw area through
 * mGPlaybackGraphics.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using static PelneMex.CommonLib;

using System.Security.Principal;

namespace com.mivibex.Playback
{
	public partial class PelreTec : System.Windows.Forms.UserControl
	{
		private static string AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
		/// <summary>
		/// Built once from the common application data folder plus the vendor folder and product
		/// name.
		/// </summary>
		private static string AppStartupPath = AppDataPath + "/Example Vendor/" + Application.ProductName;

		#region Enumeration Variables

		public enum ePTZType
		{
			NONE = 0,
			OPTICAL = 1, 
			DIGITAL = 2
		}

		#endregion
		
		#region Delegates & Events

		public delegate void DownloadCompleteHandler(object sender, string vzIP, string camIndex);
		public delegate void FinDispSecHandler(object sender, bool value1);

		public delegate void Button_MouseDownHandler(object sender, BtnType enumBtnType, System.Windows.Forms.MouseEventArgs e);
		public delegate void PbThread_EndDownHandler();

		#endregion 

		#region Functions for Zoom in/out/pan

		/// <summary>
		/// Image zoom & pan to currently displaying image
		/// </summary>
		private void refreshCurrentImage()
		{
			Rectangle mRecOrigin	= new Rectangle(0, 0, 0, 0);
			Rectangle mRecZoomed	= new Rectangle(0, 0, 0, 0);
			// A zoom value of zero or below shows the whole buffer; only a positive value uses the
			// zoom rectangle.
			if(mfDZoomValue > 0f)
			{
				// Maps control coordinates to bitmap pixels; the cast truncates before scaling, so
				// with TLX 100.7, buffer width 1280 and control width 640 the result is
				// 100*1280/640 = 200.
				mRecOrigin.X		= ((int)mfDZoomRectTLX * mBMImageBuffer.Width / this.Width);
				mRecOrigin.Y		= ((int)mfDZoomRectTLY * mBMImageBuffer.Height / iDrawAreaHeight);
				mRecOrigin.Width	= ((int)mfDZoomRectWidth * mBMImageBuffer.Width / this.Width);
				mRecOrigin.Height	= ((int)mfDZoomRectHeight * mBMImageBuffer.Height / iDrawAreaHeight);
			}
			else
			{
				mRecOrigin.X		= 0;
				mRecOrigin.Y		= 0;
				mRecOrigin.Width	= mBMImageBuffer.Width;
				mRecOrigin.Height	= mBMImageBuffer.Height;
			}
		
			//Size Of Width & Height when displaying on screen
			mRecZoomed.X		= 0;
			mRecZoomed.Y		= 0;
			mRecZoomed.Width	= this.Width;
			mRecZoomed.Height	= iDrawAreaHeight;
			
			mGPlaybackGraphics.DrawImage(mBMImageBuffer, mRecZoomed, mRecOrigin, GraphicsUnit.Pixel ); 	
		}
		#endregion
		#region Playback Button Images/Text

		/// <summary>
		/// Holds a display string and an integer value, both read-only after construction.
		/// </summary>
		private class IsoMin
		{
			private int iValue;
			private string strDisplay;
			public IsoMin(string pstrDisplayMem, int piValueMem)
			{
				strDisplay	= pstrDisplayMem;
				iValue		= piValueMem;
			}

			public string DisplayMem
			{
				get { return strDisplay; }
			}

			public int ValueMem
			{
				get { return iValue; }
			}
		}

		/// <summary>
		/// Pack=1 removes padding, so the fields take 2+4+2+2+4 = 14 bytes in declaration order.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, Pack=1)]
		internal struct BITMAPFILEHEADER 
		{
			public short bfType;
			public int bfSize;
			public short bfReserved1;
			public short bfReserved2;
			public int bfOffBits;
		}
		#endregion

		#region Functions

		# region Set text for lable

		private delegate void SetDebugTextCallback(string text);
		private delegate void ShowThumbNailCallback(bool bShow);

		private delegate void SetLabelCallback(string text);
		private delegate void SetStatusTextCallback(string text);
		private delegate void SetLabelVisibleCallback(string text, bool bShow);
		#endregion

		#endregion
	}
}
