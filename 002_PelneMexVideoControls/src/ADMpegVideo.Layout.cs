using System;
using System.Windows.Forms;

namespace PelneMex.VideoControls
{
	/// <summary>
	/// Summary description for ADMpegVideo.
	/// </summary>
	public partial class ADMpegVideo : System.Windows.Forms.UserControl
	{
		#region UI EVENT HANDLERS
		private void mPicThumbNail_MouseLeave(object sender, System.EventArgs e)
		{
		}

		private void resizeComponents()
		{
			mPBConnectionProgress.Width = this.Width/3;
			mPBConnectionProgress.Height = 20;
			mPBConnectionProgress.Top = this.ClientSize.Height - mPBConnectionProgress.Height - 5;
			mPBConnectionProgress.Left = 40;
			mLblStatus.Width = this.Width;
			mLblStatus.Height = this.Height;
			mLblStatus.Top = mLblStatus.Left = 0;
			mPicThumbNail.Width = this.Width/5;
			mPicThumbNail.Height = this.Height/5;	
			mPicThumbNail.Top = mPicThumbNail.Left = 0;
			// Graphics objects are created anew on every resize so drawing uses the current client
			// size; the previous ones are disposed before being replaced, under the lock that the
			// display threads draw under.
			lock (this)
			{
				if (mGVideoGraphics != null)
					mGVideoGraphics.Dispose();
				if (mGThumbnailGraphics != null)
					mGThumbnailGraphics.Dispose();
				mGVideoGraphics = this.CreateGraphics();
				mGThumbnailGraphics = mPicThumbNail.CreateGraphics();
			}
			iDrawAreaHeight = this.Height;
			// A negative zoom value resets digital zoom, so every resize discards any zoom window.
			this.setDigitalZoomValue(-1);
		}
		private void ADMpegVideo_SizeChanged(object sender, System.EventArgs e)
		{
			resizeComponents();
		}
		#endregion

		#region DIGITAL PTZ
		/*Given a center point does the rest of what doDigitalPTZ() does*/
		
		public void doDigitalPTZ(int X,int Y)
		{
			//First set the TL point to the center of the rect
			float fX = mfDZoomRectTLX + mfDZoomRectWidth /2;
			float fY = mfDZoomRectTLY + mfDZoomRectHeight /2;
			

			//The convert the center point of the mouse to the mpeg space
			fX -= this.convertToZoomSpaceValue(this.Width/2 - X,mfDZoomValue);
			// The click's offset from the control centre is scaled into zoom space and subtracted,
			// moving the window centre toward the click.
			fY -= this.convertToZoomSpaceValue(this.Height/2 - Y,mfDZoomValue);
			// Truncating to int drops fractional offsets.
			setDZoomCenterAt((int)fX,(int)fY);

		}
		#endregion
	}
}
