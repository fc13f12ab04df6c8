/*
 * Keeps an ordered set of camera view controls for a host UserControl and turns each control's
 * mouse, drag, alert, button and playback events into events of its own, identified by the
 * control's slot number. The add methods attach the handlers, hide the control, append it to the
 * inner list and store its list index in Tag. Every handler reads the slot back from Tag, so Tag
 * matches the position only while controls are appended and none are taken out of the list, as the
 * shown methods do. The clear methods reset controls through init under a lock on the collection,
 * while drag events go straight to the host, which must be a ViewControl.
 */
using System;
using System.Collections.Generic;

using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.Remoting.Contexts;
using openCamCtrl;
using static PelneMex.CommonLib;
namespace DrareRa
{
    [Synchronization]
    class CamControlArray : System.Collections.CollectionBase
    {
        /// <summary>
        /// Backing delegates for the events below. The handlers call Invoke on them directly, so
        /// each event needs a subscriber before any control raises its source event.
        /// </summary>
        System.EventHandler mMouseEntered;
        System.EventHandler mMouseLeft;
        System.EventHandler mMouseMoved;
        AlertAcknowledgedHandler mOnAlertAcknowledged;
        System.EventHandler mVideoControlMouseDown;

        MouseEventHandler mFullScreenBtnMouseDown;
        MouseEventHandler mCamControlBtnMouseDown;
        Button_MouseDownHandler mButtonMouseDown;

        PlaybackFinishedDisplayingSecondHandler mCamControl_PlaybackFinishedDisplayingSecond;

        /// <summary>
        /// Set once in the constructor. The drag handlers cast it to ViewControl, and two of the
        /// three add methods put new controls into its Controls collection.
        /// </summary>
        readonly UserControl HostControl;
        internal event System.EventHandler MouseEntered
        {
            // On an instance accessor, Synchronized takes a lock on this object, the same monitor
            // the clear methods take with lock (this), so subscribing waits while a reset is
            // running.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { mMouseEntered += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { mMouseEntered -= value; }
        }
        internal event System.EventHandler MouseLeft
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { mMouseLeft += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { mMouseLeft -= value; }
        }
        internal event System.EventHandler MouseMoved
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { mMouseMoved += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { mMouseMoved -= value; }
        }
        internal event AlertAcknowledgedHandler OnAlertAcknowledged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { mOnAlertAcknowledged += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { mOnAlertAcknowledged -= value; }
        }

        /// <summary>
        /// Subscribers receive the slot number as a string in the sender argument, not the camera
        /// control itself.
        /// </summary>
        internal event System.EventHandler VideoControl_MouseDown
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { mVideoControlMouseDown += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { mVideoControlMouseDown -= value; }
        }

        internal event System.Windows.Forms.MouseEventHandler FullScreenBtn_MouseDown
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { mFullScreenBtnMouseDown += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { mFullScreenBtnMouseDown -= value; }
        }

        internal event System.Windows.Forms.MouseEventHandler CamControlBtn_MouseDown
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { mCamControlBtnMouseDown += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { mCamControlBtnMouseDown -= value; }
        }

        internal event Button_MouseDownHandler Button_MouseDown
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { mButtonMouseDown += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { mButtonMouseDown -= value; }
        }

        internal event PlaybackFinishedDisplayingSecondHandler CamControl_PlaybackFinishedDisplayingSecond
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { mCamControl_PlaybackFinishedDisplayingSecond += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { mCamControl_PlaybackFinishedDisplayingSecond -= value; }
        }

        /// <summary>
        /// siSlotNo is the control's Tag parsed as Int16, which is its index in this collection.
        /// </summary>
        internal delegate void AlertAcknowledgedHandler(short siSlotNo);
        /// <summary>
        /// In every shown call exactly one of bShowLive, bSynchronize and bPanic is true, and
        /// bShowPlayback is always passed false; instant playback goes through
        /// CamControlBtn_MouseDown instead.
        /// </summary>
        internal delegate void Button_MouseDownHandler(short siSlotNo, bool bShowLive, bool bSynchronize, bool bShowPlayback, bool bPanic, MouseEventArgs e);

        internal delegate void PlaybackFinishedDisplayingSecondHandler(short iSlotNo, DateTime currentSecondsTimestamp);

        internal CamControlArray(System.Windows.Forms.UserControl host)
        {
            HostControl = host;
        }


        /// <summary>
        /// Locks List.SyncRoot, which is a different object from the one the clear methods lock.
        /// The cast assumes every item is an openCameraCtrl, and an index outside 0..Count-1 throws
        /// from the inner list.
        /// </summary>
        internal openCamCtrl.openCameraCtrl this[int Index]
        {
            get
            {
                lock (List.SyncRoot)
                {
                    return (openCamCtrl.openCameraCtrl)List[Index];
                }
            }
        }

        
        /// <summary>
        /// Only hides the last control; it stays in the list and Count does not change, so slot
        /// indexes stay valid.
        /// </summary>
        void Remove()
        {
            try
            {

                if (Count  > 0)
                {
                    this[Count-1].Visible = false;                    
                }
            }
            catch(Exception rmException)
            {
                ViewControl.logError("Remove- OpenCamCount->" + Count, rmException);
            }
        }
        /// <summary>
        /// Hides each control and resets it with init, passing empty strings, "-1", 5, false flags
        /// and 0. It keeps the control's Encrypted setting, PTZ type, codec and player mode. Count
        /// is read once into OpenCamCount, so with four controls i runs 0 to 3. If any step throws,
        /// the loop stops there and the log shows both the snapshot and the current count.
        /// </summary>
        internal void RemoveAll()
        {
            int OpenCamCount = 0;
            Int16 i = 0;
            try
            {
                lock (this)
                {
                    if (Count > 0)
                    {
                        OpenCamCount = Count;

                        for (i = 0; i < OpenCamCount; i++)
                        {
                            this[i].Visible = false;
                            this[i].init(this[i].Encrypted, "","", "", "-1", "", "", "", "", 5, this[i].CAM_PTZ_TYPE, false, false, 0, this[i].CurrVideoCodec, this[i].CurrPlayerMode);
                            // Flash video controls also get their status text cleared after init.
                            if (this[i].CurrVideoCodec == VideoCodec.FlashVideo)
                            {
                                this[i].setVideoStatusText("");
                            }
                        }
                    }
                }
            }
            catch (Exception Exc)
            {
                ViewControl.logError("RemoveAll- OpenCamCount->" + OpenCamCount + ", Count Now->" + Count, Exc);
            }
        }

        /// <summary>
        /// Same reset as RemoveAll, but the controls keep their current visibility.
        /// </summary>
        internal void ClearAllSlots()
        {
            int OpenCamCount = 0;
            Int16 i = 0;
            try
            {
                lock (this)
                {
                    if (Count > 0)
                    {
                        OpenCamCount = Count;

                        for (i = 0; i < OpenCamCount; i++)
                        {
                            this[i].init(this[i].Encrypted, "", "", "", "-1", "", "", "", "", 5, this[i].CAM_PTZ_TYPE, false, false, 0, this[i].CurrVideoCodec, this[i].CurrPlayerMode);
                            if (this[i].CurrVideoCodec == VideoCodec.FlashVideo)
                            {
                                this[i].setVideoStatusText("");
                            }
                        }
                    }
                }
            }
            catch (Exception Exc)
            {
                ViewControl.logError("ClearAllSlots- OpenCamCount->" + OpenCamCount + ", Count Now->" + Count, Exc);
            }
        }
        
        /// <summary>
        /// Resets one slot. A slotNo of Count or more is ignored without a message, so with four
        /// controls slot 4 does nothing. A negative slotNo passes the check and throws in the
        /// indexer; that is caught and logged, and OpenCamCount is logged as 0 because it is never
        /// assigned here.
        /// </summary>
        internal void ClearSlot(short slotNo)
        {
            int OpenCamCount = 0;
            try
            {
                lock (this)
                {
                    if (Count > 0)
                    {
                        if (slotNo < Count) 
                        {
                            this[slotNo].init(this[slotNo].Encrypted, "","", "", "-1", "", "", "", "", 5, this[slotNo].CAM_PTZ_TYPE, false, false, 0, this[slotNo].CurrVideoCodec, this[slotNo].CurrPlayerMode);
                            if (this[slotNo].CurrVideoCodec == VideoCodec.FlashVideo)
                            {
                                this[slotNo].setVideoStatusText("");
                            }
                        }
                    }
                }
            }
            catch (Exception Exc)
            {
                ViewControl.logError("ClearSlot- OpenCamCount->" + OpenCamCount + ", Count Now->" + Count, Exc);
            }
        }

        /// <summary>
        /// Passes the Tag text, for example "2", as the sender so subscribers know which slot the
        /// pointer entered.
        /// </summary>
        void MouseEnterHandler(object sender, System.EventArgs e)
        {
            mMouseEntered.Invoke( ((openCamCtrl.openCameraCtrl)sender).Tag.ToString(), e);
        }

        void MouseLeaveHandler(object sender, System.EventArgs e)
        {
            mMouseLeft.Invoke(((openCamCtrl.openCameraCtrl)sender).Tag.ToString(), e);
        }

        void MouseMoveHandler(object sender, MouseEventArgs e)
        {
            mMouseMoved.Invoke(((openCamCtrl.openCameraCtrl)sender).Tag.ToString(), e);
        }

        /// <summary>
        /// Parses Tag to Int16 and hands the slot, the control and the drag data to the host, whose
        /// cast to ViewControl throws if the host is another kind of UserControl.
        /// </summary>
        void DragEnterHandler(object sender, DragEventArgs e)
        {
            ((ViewControl)HostControl).RaisecamControlDragEnter(Int16.Parse(((openCamCtrl.openCameraCtrl)sender).Tag.ToString()), sender, e);
        }

        void DragDropHandler(object sender, DragEventArgs e)
        {
            ((ViewControl)HostControl).RaisecamControlDragDrop(Int16.Parse(((openCamCtrl.openCameraCtrl)sender).Tag.ToString()), sender, e);
        }

        /// <summary>
        /// Tag holds a boxed int, so ToString gives digits that Int16.Parse accepts while the index
        /// fits in a short.
        /// </summary>
        void AlertAcknowledged(openCameraCtrl sender ) 
        {
            mOnAlertAcknowledged.Invoke(Int16.Parse(sender.Tag.ToString()));
        }


        void VideoControl_MouseDownHandler(object sender, System.EventArgs e)
        {
            mVideoControlMouseDown.Invoke(((openCamCtrl.openCameraCtrl)sender).Tag.ToString(), e);
        }

        /// <summary>
        /// Passes on the timestamp of the second the control has just finished showing, together
        /// with its slot.
        /// </summary>
        private void OnCamControl_PlaybackFinishedDisplayingSec(object sender, DateTime currentSecondsTimestamp)
        {
            mCamControl_PlaybackFinishedDisplayingSecond.Invoke(Int16.Parse(((openCamCtrl.openCameraCtrl)sender).Tag.ToString()), currentSecondsTimestamp);
        }


        /// <summary>
        /// Sends each button type to a matching event. Live, Synchronize and Panic go to
        /// Button_MouseDown with one flag set, InstantPlayback goes to CamControlBtn_MouseDown and
        /// FullScreen goes to FullScreenBtn_MouseDown.
        /// </summary>
        private void OnButton_MouseDown(object sender, BtnType CurrBtnType, MouseEventArgs e)
        {
            switch (CurrBtnType)
            {
                case BtnType.Live:
                    mButtonMouseDown.Invoke(Int16.Parse(((openCamCtrl.openCameraCtrl)sender).Tag.ToString()), true, false, false, false, e);
                    break;
                case BtnType.Synchronize:
                    mButtonMouseDown.Invoke(Int16.Parse(((openCamCtrl.openCameraCtrl)sender).Tag.ToString()), false, true, false, false, e);
                    break;
                case BtnType.InstantPlayback:
                    mCamControlBtnMouseDown.Invoke(((openCamCtrl.openCameraCtrl)sender).Tag.ToString(), e);
                    break;
                case BtnType.Panic:
                    mButtonMouseDown.Invoke(Int16.Parse(((openCamCtrl.openCameraCtrl)sender).Tag.ToString()), false, false, false, true, e);
                    break;
                // These PTZ direction pad buttons share one empty case and raise nothing here. Any
                // button type that is not listed is ignored the same way.
                case BtnType.PTZ_DIRECTIONPAD_AUTO:

                case BtnType.PTZ_DIRECTIONPAD_PRESETS:

                case BtnType.PTZ_DIRECTIONPAD_APERTURE:

                    break;

                // Full screen uses the string slot form, like the mouse events, rather than the
                // Int16 form.
                case BtnType.FullScreen:

                    mFullScreenBtnMouseDown.Invoke(((openCamCtrl.openCameraCtrl)sender).Tag.ToString(), e);

                    break;
            }
        }




        /// <summary>
        /// Builds a control at the given size and position, attaches every handler, hides it,
        /// appends it and adds it to the host's Controls. Unlike the other add methods it has no
        /// try block, so errors reach the caller.
        /// </summary>
        internal openCamCtrl.openCameraCtrl AddNewCamControlOld(int piWidth, int piHeight, int piLeft, int piTop)
        {
            openCamCtrl.openCameraCtrl camControl = new openCamCtrl.openCameraCtrl();
            camControl.MouseEnter += new EventHandler(MouseEnterHandler);
            camControl.MouseLeave += new EventHandler(MouseLeaveHandler);
            camControl.MouseMove += new MouseEventHandler(MouseMoveHandler);
            camControl.DragEnter += new DragEventHandler(DragEnterHandler);
            camControl.DragDrop += new DragEventHandler(DragDropHandler);
            camControl.Alert_Acknowledged += new openCameraCtrl.Alert_AcknowledgedEventHandler(AlertAcknowledged);
            camControl.VideoControl_MouseDown += new openCameraCtrl.VideoControl_MouseDownEventHandler(VideoControl_MouseDownHandler);

            camControl.ButtonMouseDown += new openCameraCtrl.ButtonMouseDownEventHandler(OnButton_MouseDown);

            camControl.PlaybackFinishedDisplayingSec += new openCameraCtrl.PlaybackFinishedDisplayingSecEventHandler(OnCamControl_PlaybackFinishedDisplayingSec);

            

            camControl.AllowDrop = true;
            camControl.Width = piWidth;
            camControl.Height = piHeight;
            camControl.Left = piLeft;
            camControl.Top = piTop;
            camControl.Visible = false;

            List.Add(camControl);

            HostControl.Controls.Add(camControl);

            // Set after List.Add so that Count - 1 is this control's own index; the third control
            // added gets Tag 2.
            camControl.Tag = (List.Count - 1);

            return camControl;
        }

        
        /// <summary>
        /// Wires up a control the caller already created, but does not add it to the host's
        /// Controls, so placing it on screen is left to the caller. If an exception is thrown
        /// before List.Add, the control keeps any handlers already attached but is not added to the
        /// collection.
        /// </summary>
        internal void AddNewCamControl(openCamCtrl.openCameraCtrl aCamControl)        
        {
            try
            {
                aCamControl.MouseEnter += new EventHandler(MouseEnterHandler);
                aCamControl.MouseLeave += new EventHandler(MouseLeaveHandler);
                aCamControl.MouseMove += new MouseEventHandler(MouseMoveHandler);
                // The two drag subscriptions have their own try blocks, so a failure there is
                // logged and the remaining setup still runs.
                try
                {
                    aCamControl.DragEnter += new DragEventHandler(DragEnterHandler);
                }
                catch (Exception DragEnter_Evnt)
                {
                    ViewControl.logError("AddNewCamControl", DragEnter_Evnt);
                }
                try
                {
                    aCamControl.DragDrop += new DragEventHandler(DragDropHandler);
                }
                catch (Exception DragEnter_Evnt)
                {
                    ViewControl.logError("AddNewCamControl", DragEnter_Evnt);
                }

                aCamControl.Alert_Acknowledged += new openCameraCtrl.Alert_AcknowledgedEventHandler(AlertAcknowledged);
                aCamControl.VideoControl_MouseDown += new openCameraCtrl.VideoControl_MouseDownEventHandler(VideoControl_MouseDownHandler);

                aCamControl.ButtonMouseDown += new openCameraCtrl.ButtonMouseDownEventHandler(OnButton_MouseDown);

                aCamControl.PlaybackFinishedDisplayingSec += new openCameraCtrl.PlaybackFinishedDisplayingSecEventHandler(OnCamControl_PlaybackFinishedDisplayingSec);

            
                aCamControl.AllowDrop = true;
                aCamControl.Visible = false;

                List.Add(aCamControl);

                aCamControl.Tag = (List.Count - 1);
            }
            catch (Exception camNewE)
            {
                // Failures in the outer block go to showError rather than logError.
                ViewControl.showError("AddNewCamControl", camNewE);
            }
        }


        /// <summary>
        /// Creates a control with default size and position and adds it to both this collection and
        /// the host, as the geometry overload does. Only the DragDrop subscription has its own try
        /// block here; a DragEnter failure goes to the outer handler.
        /// </summary>
        internal void AddNewCamControl()
        {
            try
            {
                openCamCtrl.openCameraCtrl camControl = new openCamCtrl.openCameraCtrl();
                camControl.MouseEnter += new EventHandler(MouseEnterHandler);
                camControl.MouseLeave += new EventHandler(MouseLeaveHandler);
                camControl.MouseMove += new MouseEventHandler(MouseMoveHandler);
                camControl.DragEnter += new DragEventHandler(DragEnterHandler);
                try
                {
                    camControl.DragDrop += new DragEventHandler(DragDropHandler);
                }
                catch (Exception DragEnter_Evnt)
                {
                    ViewControl.logError("AddNewCamControl", DragEnter_Evnt);
                }
                camControl.Alert_Acknowledged += new openCameraCtrl.Alert_AcknowledgedEventHandler(AlertAcknowledged);
                camControl.VideoControl_MouseDown += new openCameraCtrl.VideoControl_MouseDownEventHandler(VideoControl_MouseDownHandler);

                camControl.ButtonMouseDown += new openCameraCtrl.ButtonMouseDownEventHandler(OnButton_MouseDown);

                camControl.PlaybackFinishedDisplayingSec += new openCameraCtrl.PlaybackFinishedDisplayingSecEventHandler(OnCamControl_PlaybackFinishedDisplayingSec);


                camControl.AllowDrop = true;
                camControl.Visible = false;

                List.Add(camControl);

                HostControl.Controls.Add(camControl);

                // Tag gets the new list index here too, so slots stay in the order controls were
                // added, whichever add method was used.
                camControl.Tag = (List.Count - 1);
            }
            catch (Exception camNewE)
            {
                ViewControl.showError("AddNewCamControl", camNewE);
            }
        }
    }
}
