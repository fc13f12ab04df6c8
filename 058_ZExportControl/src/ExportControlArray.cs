/*
 * Keeps an ordered set of MivibexRecorder controls that sit on one host UserControl and re-raises
 * their events with the slot number of the control that raised them. AddNewCamControl builds each
 * control hidden, subscribes this class to its events, appends it to the inner list and to the
 * host's Controls, then stores its list index in Tag. The private handlers read that Tag back to
 * tell listeners which slot an event came from. RemoveAll, DisposeAll and Remove detach controls
 * from the host and dispose them.
 */
using System;
using System.Windows.Forms;
using com.mivibex.Download;
using System.Runtime.CompilerServices;
using System.Runtime.Remoting.Contexts;

namespace ZExportControl
{
    [Synchronization]
    public class ExportControlArray : System.Collections.CollectionBase
    {
        public delegate void FileDownloadedToDiskHandlerDelegate(string strSlotNo, object sender, string fullFilePath);
        public delegate void FinDisplayingSecHandler(string strSlotNo, bool value1);
        public delegate void SlotDownloadCompleteHandler(string strSlotNo, string zerverIP, string camIndex);
        public delegate void SlotDragHandler(short siSlotNo, object sender, DragEventArgs e);

        public event FileDownloadedToDiskHandlerDelegate OnFileDownloadedToDisk;
        public event FinDisplayingSecHandler OnFinDisplayingSec;
        public event SlotDragHandler OnSlotDragEnter;
        public event SlotDragHandler OnSlotDragDrop;
        public event EventHandler StrPbControl_MouseDown;
        public event SlotDownloadCompleteHandler OnSlotDownloadComplete; 
        /// <summary>
        /// Reads under the inner list's SyncRoot; an index outside 0..Count-1 throws from the inner
        /// list.
        /// </summary>
        public MivibexRecorder this[Int32 Index]
        {
            get
            {
                lock (List.SyncRoot)
                {
                    return (MivibexRecorder)List[Index];
                }
            }
        }
        /// <summary>
        /// Set once by the constructor; every added control becomes a child of this host, and the
        /// removal methods detach controls from it.
        /// </summary>
        private readonly UserControl HostControl;
        public ExportControlArray(UserControl host)
        {

            HostControl = host;
        }
        /// <summary>
        /// Acts only on the last control: it is taken off the host and disposed, and any exception
        /// is logged with the count at that moment.
        /// </summary>
        private void Remove()
        {
            try
            {
                if (this.Count > 0)
                {
                    HostControl.Controls.Remove(this[this.Count - 1]);
                    this[Count - 1].Dispose();
                }
           }
            catch (Exception ex)
            {
                ZExportControl.logError("Remove- OpenCamCount->" + this.Count, ex);
            }
        }
        /// <summary>
        /// Hides every control before detaching any, then removes and disposes them from the last
        /// index down, and finally empties the list. If a step throws, the log shows both the count
        /// at the start and the count afterwards.
        /// </summary>
        public void RemoveAll()
        {
            Int32 stimCount = 0;
            try
            {
                lock (this)
                {
                    bool mbol = (this.Count > 0);
                    if (mbol)
                    {
                        stimCount = this.Count;
                        // A short counter limits this loop to 32767 controls.
                        for (short I = 0; I < stimCount; I++)
                        {
                            this[I].Visible = false;
                        }


                        for (int i = stimCount - 1; i >= 0; i--)
                        {
                            HostControl.Controls.Remove(this[i]);
                            this[i].Dispose();
                        }
                        
                        List.Clear();
                    }
                }
            }
            catch (Exception ex)
            {
                ZExportControl.logError("RemoveAll- OpenCamCount->" + stimCount.ToString() + ", Count Now->" + this.Count.ToString(), ex);
            }
        }

        /// <summary>
        /// Detaches and disposes every control from the last index down, like RemoveAll, but does
        /// not clear the list, so the entries keep their indexes.
        /// </summary>
        public void DisposeAll()
        {
            try
            {

                int stimCount = this.Count;
                for (int i = stimCount - 1; i >= 0; i--)
                {
                    HostControl.Controls.Remove(this[i]);
                    this[i].Dispose();
                }

            }
            catch (Exception ex)
            {
                ZExportControl.logError("DisposeAll", ex);
            }
        }

        /// <summary>
        /// The slot number is the Tag that AddNewCamControl stored as the control's list index,
        /// passed on as text.
        /// </summary>
        private void DownloadComplete(object sender, string zerverIP,  string camIndex)
        {
            OnSlotDownloadComplete.Invoke( ((MivibexRecorder)sender).Tag.ToString(), zerverIP, camIndex );           
        }
        private void FileDownloadedToDiskHandler(object sender, string fullFilePath)
        {
            OnFileDownloadedToDisk.Invoke(((MivibexRecorder)sender).Tag.ToString(), sender, fullFilePath);
        }
        private void FinDisplayingSec(object sender, bool value1)
        {
            OnFinDisplayingSec.Invoke(((MivibexRecorder)sender).Tag.ToString(), value1);
        }

        /// <summary>
        /// The Tag text is parsed back to a short, so the control at index 3 reaches listeners as
        /// slot 3.
        /// </summary>
        private void DragEnterHandler(Object sender, DragEventArgs e)
        {
            OnSlotDragEnter.Invoke((Int16)Int16.Parse( ((MivibexRecorder)sender).Tag.ToString()), sender, e);
        }

        private void DragDropHandler(Object sender, DragEventArgs e)
        {
            OnSlotDragDrop.Invoke((Int16)Int16.Parse(((MivibexRecorder)sender).Tag.ToString()), sender, e);
        }

        /// <summary>
        /// Adds a control hidden, so the caller decides when it shows. Both drag events and the
        /// recorder's three events are routed to the private handlers above.
        /// </summary>
        public MivibexRecorder AddNewCamControl(Int32 piWidth, Int32 piHeight, Int32 piLeft, Int32 piTop)
        {
            MivibexRecorder stmobjNewCamControl = new MivibexRecorder();

            stmobjNewCamControl.DragEnter += new DragEventHandler(DragEnterHandler);
            stmobjNewCamControl.DragDrop += new DragEventHandler(DragDropHandler);
            stmobjNewCamControl.AllowDrop = true;
            
            stmobjNewCamControl.Width = piWidth;
            stmobjNewCamControl.Height = piHeight;
            stmobjNewCamControl.Left = piLeft;
            stmobjNewCamControl.Top = piTop;
            stmobjNewCamControl.Visible = false;

            stmobjNewCamControl.FinDisplayingSec += new MivibexRecorder.FinDispSecHandler(FinDisplayingSec);
            stmobjNewCamControl.OnDownloadComplete += new MivibexRecorder.DownloadCompleteHandler(DownloadComplete);
            stmobjNewCamControl.OnFileDownloadedToDisk += new MivibexRecorder.FileDownloadedToDiskHandlerDelegate(FileDownloadedToDiskHandler);

            
            // Tag is set only after the Add, so Count - 1 is this control's own index: the first
            // control gets 0, the second 1.
            this.List.Add(stmobjNewCamControl);
            HostControl.Controls.Add(stmobjNewCamControl);

            stmobjNewCamControl.Tag = List.Count - 1;
            return stmobjNewCamControl;
        }


        /// <summary>
        /// Same as the shorter overload, but also sets the two export flags and removes the status
        /// label border. It does not attach OnFileDownloadedToDisk, so file-to-disk events from
        /// these controls are not forwarded by this class.
        /// </summary>
        public MivibexRecorder AddNewCamControl(Int32 piWidth, Int32 piHeight, Int32 piLeft, Int32 piTop, Boolean isExportMode, Boolean isExportHover)
        {
            MivibexRecorder stmobjNewCamControl = new MivibexRecorder();

            stmobjNewCamControl.DragEnter += new DragEventHandler(DragEnterHandler);
            stmobjNewCamControl.DragDrop += new DragEventHandler(DragDropHandler);
            stmobjNewCamControl.AllowDrop = true;

            stmobjNewCamControl.Width = piWidth;
            stmobjNewCamControl.Height = piHeight;
            stmobjNewCamControl.Left = piLeft;
            stmobjNewCamControl.Top = piTop;
            stmobjNewCamControl.Visible = false;

            stmobjNewCamControl.FinDisplayingSec += new MivibexRecorder.FinDispSecHandler(FinDisplayingSec);

            stmobjNewCamControl.FOR_EXPORT_ONLY = isExportMode;

            stmobjNewCamControl.EXPORT_PANEL_HOVER = isExportHover;

            stmobjNewCamControl.StatusLblBorderStyle = BorderStyle.None;

            stmobjNewCamControl.OnDownloadComplete += new MivibexRecorder.DownloadCompleteHandler(DownloadComplete);


            this.List.Add(stmobjNewCamControl);
            HostControl.Controls.Add(stmobjNewCamControl);

            stmobjNewCamControl.Tag = List.Count - 1;
            return stmobjNewCamControl;
        }
    }
}
