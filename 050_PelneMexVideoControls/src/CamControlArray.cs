/*
 * Keeps an ordered list of camera controls placed on one host UserControl. AddNewCamControl builds
 * each control hidden, wires its drag, playback and mouse events, and stores its list position in
 * Tag. The private handlers read that Tag back as the slot number when forwarding events.
 * RemoveAll hides every control, then detaches and disposes them from last to first before
 * clearing the list; DisposeAll does the same but neither hides them nor clears the list. Teardown
 * errors are logged through SyncPlayback.logError rather than thrown.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Runtime.Remoting.Contexts;

namespace PelneMex.VideoControls
{
	[Synchronization]
	internal class CamControlArray: CollectionBase
	{
		public delegate void FinDisplayingSecHandler(string strSlotNo, DateTime value1);
		public delegate void SlotDragHandler(short siSlotNo, object sender, DragEventArgs e);

		public event FinDisplayingSecHandler OnFinDisplayingSec;
		private readonly System.Windows.Forms.UserControl HostControl;
		public event SlotDragHandler OnSlotDragEnter;
		public event SlotDragHandler OnSlotDragDrop;
		public event EventHandler StrPbControl_MouseDown;

		public CamControlArray(System.Windows.Forms.UserControl host)	//Constructor		
		{
			HostControl = host;		
		}
		/// <summary>
		/// Read-only indexer that casts the stored item; reads hold the lock on List.SyncRoot.
		/// </summary>
		public openCamCtrl.openCameraCtrl this[int Index]
		{
			get
			{
				lock(this.List.SyncRoot) //lock for thread-safety
				{
					return (openCamCtrl.openCameraCtrl)List[Index];	
				}
			}
		}
		/// <summary>
		/// Detaches and disposes only the last control in the list.
		/// </summary>
		private void Remove()
		{			
			try
			{
				if (this.Count > 0)
				{
					HostControl.Controls.Remove (	this[Count-1]  );
					this[Count-1].Dispose();			
				}
			}
			catch (System.Exception objError)
			{
				SyncPlayback.logError("Remove- OpenCamCount->" + this.Count ,objError);
			}
		}
		public void RemoveAll()
		{
			int iCount = 0;
			lock(this)
			{
				try
				{
					if (this.Count > 0)
					{
						iCount=this.Count;
						for (short i=0;i<iCount;i++)
						{
							this[i].Visible = false;
						}
						// The list is untouched until Clear, so indices stay valid while each
						// control is detached and disposed.
						for (int n= iCount-1; n >= 0  ;n--)
						{						
							HostControl.Controls.Remove (	this[n]  );
							this[n].Dispose();					
						}
						List.Clear();
					}
				}
				catch(System.Exception objError)
				{
					SyncPlayback.logError("RemoveAll- OpenCamCount->" + iCount + ", Count Now->" + this.Count ,objError);
				}
			}
		}
		public void DisposeAll()
		{
			try
			{
				int iTotalCam = this.Count;

				// The list entries stay in place after disposal.
				for (int n= iTotalCam-1; n >= 0  ;n--)
				{				
					HostControl.Controls.Remove (	this[n]  );
					this[n].Dispose();									
				}
			}
			catch(System.Exception objError)
			{
				SyncPlayback.logError("DisposeAll",	objError);
			}
		}
		private void FinDisplayingSec(object sender, DateTime value1)
		{
			OnFinDisplayingSec(((openCamCtrl.openCameraCtrl)sender).Tag.ToString(), value1);			
		}
		private void DragEnterHandler(object sender, DragEventArgs e)
		{
			// Tag holds the int set in AddNewCamControl, so ToString then short.Parse recovers the
			// slot: the third control, with Tag 2, raises OnSlotDragEnter(2, ...).
			OnSlotDragEnter(short.Parse(((openCamCtrl.openCameraCtrl)sender).Tag.ToString()), sender, e);
		}
		private void DragDropHandler(object sender, DragEventArgs e)
		{
			OnSlotDragDrop(short.Parse(((openCamCtrl.openCameraCtrl)sender).Tag.ToString()), sender, e);
		}
		private void StrPbControl_MouseDownHandler(object sender, EventArgs e)
		{
			// The Tag string, not the control, goes out as the sender.
			StrPbControl_MouseDown(((openCamCtrl.openCameraCtrl)sender).Tag.ToString(), e);			
		}
		public openCamCtrl.openCameraCtrl AddNewCamControl(int piWidth, int piHeight, int piLeft, int piTop)
		{
			openCamCtrl.openCameraCtrl objNewCamControl = new openCamCtrl.openCameraCtrl();			

			//Events for Drop Enter and Drop
			objNewCamControl.DragEnter +=new DragEventHandler(this.DragEnterHandler);
			objNewCamControl.DragDrop +=new DragEventHandler(this.DragDropHandler);
			objNewCamControl.AllowDrop = true;

			objNewCamControl.Width	= piWidth;
			objNewCamControl.Height	= piHeight;
			objNewCamControl.Left	= piLeft;
			objNewCamControl.Top	= piTop;			
			// Starts hidden; callers set Visible themselves.
			objNewCamControl.Visible = false;
			objNewCamControl.PlaybackFinishedDisplayingSec += new openCamCtrl.openCameraCtrl.PlaybackFinishedDisplayingSecEventHandler(this.FinDisplayingSec);
			objNewCamControl.VideoControl_MouseDown +=new openCamCtrl.openCameraCtrl.VideoControl_MouseDownEventHandler(this.StrPbControl_MouseDownHandler);			
			List.Add(objNewCamControl);
			HostControl.Controls.Add(objNewCamControl);
			// Set after List.Add, so Tag is the zero-based position: the first control gets 0, the
			// second 1.
			objNewCamControl.Tag = List.Count-1;
			return objNewCamControl;
		}
		
	}
}
