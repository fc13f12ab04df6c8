/*
 * Handles placing, moving and removing device labels and map-link pictures on the map image
 * picMap, and switching between linked maps. Drops on picMap are dispatched by data format: a node
 * from treeCamera creates a label through createLabel and stores a device copy in
 * slAssignedDevices. A dragged Label or PictureBox only updates its stored X/Y, and any other data
 * becomes a new link picture from createMapLink. The per-label mouse handlers share CurrLabel and
 * the blblMouseDown flag, so MouseDown must run before MouseMove can start a drag; in map reader
 * mode, hovering a label opens the spot window instead. Device ids are kept in step across
 * slAssignedDevices, slLabelList, alCameraIdList and cmbCameras, which the delete handlers update
 * together.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.IO;
using System.Collections.Generic;
using Microsoft.Win32;
namespace CreateMapActivex
{
	/// <summary>
	/// Map used to show camera layout information.
	/// </summary>
	public partial class MapCreator : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Drop target for picMap. It picks the action by the first format present: ZTreeNode, then
		/// Label, then PictureBox; any other data is read as the bitmap for a new map link.
		/// </summary>
		private void picMap_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
            if(picMap.Image != null)
            {
                // Set before any format check, so even a drop that ends in a message marks the map
                // as modified.
                bSave = true;

                if(e.Data.GetDataPresent("ZTreeViewControl.ZTreeNode",false))
                {
                    ZTreeViewControl.ZTreeNode objZTreeNode = (ZTreeViewControl.ZTreeNode) e.Data.GetData("ZTreeViewControl.ZTreeNode");
                    
                    // Only nodes dragged from the camera tree create labels; a node from another
                    // tree adds nothing.
                    if (objZTreeNode.TreeView.Name.Equals("treeCamera"))
                    {
                        System.Windows.Forms.Label currLabel;

                        LorlaTra.CamData.DeviceInfo objDeviceInfo = (LorlaTra.CamData.DeviceInfo)objZTreeNode.Tag;

                        // The else branch treats every device that is not a Camera as a door
                        // reader.
                        if(objDeviceInfo.GetDeviceType().Equals(LorlaTra.CamData.DeviceType.Camera))
                        {
                            LorlaTra.CamData.CameraInfo objCameraInfo = (LorlaTra.CamData.CameraInfo)objDeviceInfo;

                            // A PTZ camera gets the PTZ angle and the PTZYES image; a fixed camera
                            // starts facing Up with PTZNO.
                            currLabel = createLabel(LorlaTra.CamData.DeviceType.Camera,
                                                    objCameraInfo.getCameraId(),
                                                    objCameraInfo.getPTZ()?(int)LorlaTra.CamData.AngleOfView.PTZ:(int)LorlaTra.CamData.AngleOfView.Up,
                                                    objCameraInfo.getPTZ() ? PTZYES:PTZNO);

                            currLabel.Tag = objCameraInfo;
                            // AccessibleDescription holds the device id, which other handlers use
                            // as the key into slAssignedDevices and slLabelList; AccessibleName
                            // holds the tree text used for the caption and tooltip.
                            currLabel.AccessibleDescription = objCameraInfo.getCameraId();
                            // e.X and e.Y are screen coordinates, so they are converted to picMap
                            // client coordinates before becoming the label position and the stored
                            // X/Y.
                            currLabel.Location = picMap.PointToClient(new System.Drawing.Point(e.X, e.Y));
                            currLabel.AccessibleName = objZTreeNode.Text;

                            toolTipText.SetToolTip(currLabel, objZTreeNode.Text);
                            // cmbCameras and alCameraIdList are appended together so that a combo
                            // index equals the list index; mnuDelete_Click relies on this when it
                            // removes by SelectedIndex.
                            cmbCameras.Items.Add(objZTreeNode.Text);
                            alCameraIdList.Add(currLabel.AccessibleDescription);

                            // Only the right and bottom edges are checked against the image size.
                            // For example, a drop at client X 900 on an 800-pixel-wide image shows
                            // the message, and the label is not added to picMap or
                            // slAssignedDevices.
                            if((currLabel.Left > this.picMap.Image.Width) || (currLabel.Top > this.picMap.Image.Height))
                            {
                                showMessageBox("Please Select a Location within the Map");
                            }
                            else
                            {
                                // The owning server is looked up by the server IP held on the
                                // dropped camera.
                                Hashtable htCameraList = ((LorlaTra.CamData.ServerInfo)htServerList[objCameraInfo.ZerverIP]).getDevices();
                                // The stored entry is a new CameraInfo built from the server's
                                // device table entry, keyed by the Int16 parsed from the selected
                                // treeCamera node's NodeValue. It is a separate object from the
                                // label's Tag.
                                LorlaTra.CamData.CameraInfo objSrcCameraInfo = new LorlaTra.CamData.CameraInfo((LorlaTra.CamData.CameraInfo)htCameraList[(Int16.Parse(((ZTreeViewControl.ZTreeNode)((System.Windows.Forms.TreeView)treeCamera).SelectedNode).NodeValue.ToString()))]);

                                // The new object, not the Tag object, receives the drop position
                                // and the starting direction.
                                objSrcCameraInfo.setX(currLabel.Location.X);
                                objSrcCameraInfo.setY(currLabel.Location.Y);

                                if(objCameraInfo.getPTZ())
                                {
                                    objSrcCameraInfo.setPTZ(true);
                                    objSrcCameraInfo.setDirection((int)LorlaTra.CamData.AngleOfView.PTZ);
                                }
                                else
                                {
                                    objSrcCameraInfo.setDirection((int)LorlaTra.CamData.AngleOfView.Up);
                                }
                                    
                                LorlaTra.CamData.DeviceInfo objNewDeviceInfo = objSrcCameraInfo;
                                    
                                // Keyed by camera id, the same key slLabelList uses, so later
                                // lookups by the label's AccessibleDescription find this entry.
                                slAssignedDevices.Add(objSrcCameraInfo.getCameraId(),objNewDeviceInfo);

                                // Adding the label to picMap.Controls makes it a child of the map
                                // picture, so its Location is relative to the image.
                                this.picMap.Controls.Add(currLabel);
                            }
                        }
                        else
                        {
                            // Door readers have no direction: they use the PTZ angle with PTZNO
                            // and, unlike cameras, skip the bounds check and are placed wherever
                            // dropped.
                            LorlaTra.CamData.DoorReaderInfo objDeviceReader = (LorlaTra.CamData.DoorReaderInfo)objDeviceInfo;

                            currLabel = createLabel(LorlaTra.CamData.DeviceType.DoorReader,
                                                    objDeviceReader.DeviceId,
                                                    (int)LorlaTra.CamData.AngleOfView.PTZ,
                                                    PTZNO);

                            currLabel.Tag = objDeviceReader;
                            currLabel.AccessibleDescription = objDeviceReader.DeviceId;
                            currLabel.Location = picMap.PointToClient(new System.Drawing.Point(e.X, e.Y));
                            currLabel.AccessibleName = objZTreeNode.Text;

                            toolTipText.SetToolTip(currLabel, objZTreeNode.Text);
                            cmbCameras.Items.Add(objZTreeNode.Text);
                            alCameraIdList.Add(currLabel.AccessibleDescription);

                            // The owning server is found by ControllerIP, and the same
                            // selected-node key lookup builds the stored copy that receives the
                            // position.
                            Hashtable htDeviceList = ((LorlaTra.CamData.ServerInfo)htServerList[objDeviceReader.ControllerIP]).getDevices();
                            LorlaTra.CamData.DoorReaderInfo objSrcDeviceInfo = new LorlaTra.CamData.DoorReaderInfo((LorlaTra.CamData.DoorReaderInfo)htDeviceList[(Int16.Parse(((ZTreeViewControl.ZTreeNode)((System.Windows.Forms.TreeView)treeCamera).SelectedNode).NodeValue.ToString()))]);

                            objSrcDeviceInfo.X = currLabel.Location.X;
                            objSrcDeviceInfo.Y = currLabel.Location.Y;

                            LorlaTra.CamData.DeviceInfo objNewDeviceInfo = objSrcDeviceInfo;
                                    
                            slAssignedDevices.Add(objSrcDeviceInfo.DeviceId,objNewDeviceInfo);

                            this.picMap.Controls.Add(currLabel);

                        }
                    }
                }
                else
                {
                    // A Label here is an existing device label being moved from
                    // lblMapTag_MouseMove; only its position changes.
                    if(e.Data.GetDataPresent("System.Windows.Forms.Label",false))
                    {
                        // In map reader mode the drop leaves the label and its stored position as
                        // they were.
                        if(IsMapReader.Equals(false))
                        {
                            System.Windows.Forms.Label currLabel = (System.Windows.Forms.Label) e.Data.GetData("System.Windows.Forms.Label");
                            currLabel.Location = this.picMap.PointToClient(new System.Drawing.Point(e.X, e.Y));

                            // The stored device is found through IndexOfKey on the label's id, and
                            // the new client position is written into that stored object so it
                            // matches the label.
                            LorlaTra.CamData.DeviceInfo objDeviceInfo = (LorlaTra.CamData.DeviceInfo)slAssignedDevices.GetByIndex(slAssignedDevices.IndexOfKey(currLabel.AccessibleDescription));
                            objDeviceInfo.X	= currLabel.Location.X;
                            objDeviceInfo.Y = currLabel.Location.Y;
                        }

                    }
                    else
                    {
                        // A PictureBox is an existing link picture dragged from
                        // picMapLink_MouseMove; its MapLinkInfo is found by the picture's Tag.
                        if(e.Data.GetDataPresent("System.Windows.Forms.PictureBox",false))
                        {
                            System.Windows.Forms.PictureBox pic = (System.Windows.Forms.PictureBox) e.Data.GetData("System.Windows.Forms.PictureBox");                            
                            pic.Location = this.picMap.PointToClient(new System.Drawing.Point(e.X, e.Y));

                            LorlaTra.Map.MapLinkInfo objMapLinkInfo = (LorlaTra.Map.MapLinkInfo) slAssignedMapLinks[(pic.Tag)];
                            objMapLinkInfo.setX(pic.Location.X);
                            objMapLinkInfo.setY(pic.Location.Y);
                        }
                        else
                        {
                            // Any other drop is the link icon bitmap dragged from picLink or
                            // lblMapLink, and it creates a new link picture at the drop point.
                            System.Windows.Forms.PictureBox picMapLink = createMapLink();
                            picMapLink.Image = (Image)e.Data.GetData(System.Windows.Forms.DataFormats.Bitmap);
                            picMapLink.Location = this.picMap.PointToClient(new System.Drawing.Point(e.X, e.Y));

                            LorlaTra.Map.MapLinkInfo objMapLinkInfo = new LorlaTra.Map.MapLinkInfo();
                            // The link id is the generated Tag, such as MAPLINK3, and the link has
                            // no map until mnuLinkMap_Click sets one.
                            objMapLinkInfo.setLinkId(picMapLink.Tag.ToString());
                            objMapLinkInfo.setLinkName("Not Linked");
                            toolTipText.SetToolTip(picMapLink,objMapLinkInfo.getLinkName());

                            objMapLinkInfo.setX(picMapLink.Location.X);
                            objMapLinkInfo.setY(picMapLink.Location.Y);

                            // Keyed by the same Tag string that the link menu handlers use for
                            // lookups.
                            slAssignedMapLinks.Add(picMapLink.Tag.ToString(), objMapLinkInfo);
                            this.picMap.Controls.Add(picMapLink);
                        }
                    }
                }
            }
            else
            {
                showMessageBox("Please load an image/map first");
            }
        }

        /// <summary>
        /// Passes a double click on a device label to OnCamera_DblClicked with the original sender.
        /// </summary>
        private void lblMapTag_DoubleClick(object sender, System.EventArgs e)
        {
            OnCamera_DblClicked(sender, e);
        }

        private void lblMapTag_Click(object sender, System.EventArgs e)
        {
        }

        /// <summary>
        /// Selects the pressed label, reads its lock state and picks the context menu by device
        /// type. A left press on an unlocked label arms a drag; a right press disarms it and syncs
        /// both lock menu checks.
        /// </summary>
        private void lblMapTag_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            try
            {
                cameraSelected((Label)sender);
                // The lock state is read from the stored copy in slAssignedDevices, not from the
                // Tag object.
                bLabelLock = ((LorlaTra.CamData.DeviceInfo)slAssignedDevices[((Label)sender).AccessibleDescription.ToString()]).LockPosition;

                LorlaTra.CamData.DeviceInfo objDeviceData = (LorlaTra.CamData.DeviceInfo)((Label)sender).Tag;

                // A label without a Tag gets no device-specific menu, and in map reader mode its
                // context menu is removed.
                if (objDeviceData != null)
                {
                    setDeviceLblCtxtMenu(objDeviceData.GetDeviceType());
                }
                else 
                    if (objDeviceData == null && IsMapReader)
                    {
                        //Disable the label context menu onscreen label reader
                        ((System.Windows.Forms.Label)(sender)).ContextMenu = null;
                    }

                // Only an unlocked label arms the drag that lblMapTag_MouseMove starts.
                if (e.Button == MouseButtons.Left & bLabelLock.Equals(false))
                {
                    blblMouseDown = true;
                }

                // A right press opens the context menu, so the drag flag is cleared and both lock
                // menu items show this label's lock state.
                if (e.Button == MouseButtons.Right)
                {
                    mnuLockPosition.Checked = bLabelLock;
                    mnuLockPosition2.Checked = bLabelLock;
                    blblMouseDown = false;
                }
            }
            catch (Exception ex)
            {
                showError("lblMapTag_MouseDown",ex);
            }
        }

        /// <summary>
        /// Makes lblCamera the current device and loads the details the spot window uses later:
        /// index, name, brand, PTZ, megapixel, fisheye, codec and server credentials.
        /// IsCurrCamLoggedIn is reset first. It becomes true only when the camera is found on a
        /// video server or, in OVMode, has an index of 0 or more.
        /// </summary>
        private void cameraSelected(Label lblCamera)
        {
            try
            {
                CurrLabel = lblCamera;
                // Focusing raises the label's GotFocus event, whose handler highlights it and
                // resets the other labels.
                lblCamera.Focus();

                if (IsMapReader.Equals(false))
                {
                    // The combo index is found from the device id; in map reader mode the combo is
                    // left alone.
                    cmbCameras.SelectedIndex = findCameraIndex(CurrLabel.AccessibleDescription);
                }

                IsCurrCamLoggedIn = false;

                if (CurrLabel.Tag != null)
                {
                    ((System.Windows.Forms.TreeView)treeCamera).SelectedNode = (System.Windows.Forms.TreeNode)treeCamera.Find(lblCamera.AccessibleDescription);

                    LorlaTra.CamData.DeviceInfo objDeviceInfo = (LorlaTra.CamData.DeviceInfo)lblCamera.Tag;

                    if (objDeviceInfo.GetDeviceType().Equals(LorlaTra.CamData.DeviceType.Camera))
                    {
                        // A direction can only be chosen for fixed cameras, so PTZ cameras disable
                        // the direction box.
                        cmbDirection.Enabled = (((LorlaTra.CamData.CameraInfo)objDeviceInfo).getPTZ() ? false : true);
                    }

                    string currZerverIP = null;

                    strCurrCamId = CurrLabel.AccessibleDescription;

                    // getServerObj maps the device id to its server; a null result or a non-video
                    // server skips the camera lookup.
                    LorlaTra.CamData.ServerInfo objServerInfo = getServerObj(strCurrCamId);

                    if (objServerInfo != null && objServerInfo.getServerType().Equals(LorlaTra.CamData.ServerType.VidZerver))
                    {
                        currZerverIP = strCurrZerverIP = objServerInfo.getServerIP();

                        if (currZerverIP != null)
                        {
                            Hashtable htCameraList = objServerInfo.getDevices();

                            // A linear search over the server's devices by camera id; the first
                            // match copies its settings and ends the loop. If nothing matches, the
                            // fields keep the previous camera's values and IsCurrCamLoggedIn stays
                            // false.
                            foreach (Int16 siCamIdx in htCameraList.Keys)
                            {
                                LorlaTra.CamData.CameraInfo objCameraInfo = (LorlaTra.CamData.CameraInfo)htCameraList[(siCamIdx)];

                                if (objCameraInfo.getCameraId().Equals(strCurrCamId))
                                {
                                    siCamIndex = objCameraInfo.getCameraIndex();
                                    CURRCAMERANAME = objCameraInfo.getCameraName();
                                    currCameraBrand = objCameraInfo.CAMERA_COMPANY;
                                    bPTZ = objCameraInfo.getPTZ();
                                    bMegaPixelCamera = objCameraInfo.MEGAPIXEL_CAMERA;
                                    iFishEyeCam = objCameraInfo.FISHEYE_CAMERA;

                                    IsCurrCamLoggedIn = true;

                                    setCurrentCodec(objCameraInfo);

                                    break;
                                }
                            }
                            // Credentials are taken from the server whether or not a camera
                            // matched.
                            strUserName = objServerInfo.getUsername();
                            strPassword = objServerInfo.getPassword();
                        }
                    }
                    else
                        if (OVMode == true)
                        {
                            // In OVMode a camera with a non-negative index counts as available,
                            // and its video is played at once.
                            if (objDeviceInfo is LorlaTra.CamData.CameraInfo && ((LorlaTra.CamData.CameraInfo)objDeviceInfo).getCameraIndex() >= 0)
                            {
                                IsCurrCamLoggedIn = true;

                                //showActiveCameraSpotWindow for OV Client
                                this.playVideoLabelClick(false);
                            }
                        }
                }
                else
                {
                    // A label without a Tag has no direction to edit.
                    cmbDirection.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                showError("cameraSelected",ex);
            }
        }

        /// <summary>
        /// Releasing the button disarms the pending drag, so a later move does not start one.
        /// </summary>
        private void lblMapTag_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            blblMouseDown = false;
        }

        /// <summary>
        /// Has two roles. After an armed MouseDown, the first move drags CurrLabel, but only in
        /// creator mode or ZViewMode. Otherwise, in map reader mode with ShowSpot set, hovering
        /// opens the spot window for the label under the mouse.
        /// </summary>
        private void lblMapTag_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (blblMouseDown)
            {
                // The drag takes the button's release: cleared before it, or a move queued during it starts another.
                blblMouseDown = false;
                if (IsMapReader.Equals(false) || ZViewMode)
                {
                    // CurrLabel, set by cameraSelected during MouseDown, is both the drag source
                    // and the data; picMap_DragDrop reads it back in the Label format.
                    CurrLabel.DoDragDrop(CurrLabel, DragDropEffects.Move);
                }
                else
                {
                    // Cannot monitor or move cameras in map reader mode
                }
            }
            else
            {
                // Reselection is skipped while the mouse stays over the current label and the spot
                // window is already visible, so repeated moves over one label do not reload the
                // camera.
                if (IsMapReader.Equals(true) && ShowSpot.Equals(true) && (CurrLabel != (Label)sender || SpotWindow == null || SpotWindow.Visible.Equals(false)))
                {
                    cameraSelected((Label)sender);

                    if (IsCurrCamLoggedIn == true)
                    {
                        if (SpotWindow == null)
                            createNewSpotWindow();

                        // The window is anchored at the label's bottom-right corner, converted to
                        // screen coordinates.
                        Point pntClickLocation = this.picMap.PointToScreen(new Point(CurrLabel.Location.X + CurrLabel.Width, CurrLabel.Location.Y + CurrLabel.Height));

                        // Flips the window to the other side of the label when it would run off
                        // screen. For example, with the corner at (900, 500), a 32x32 label, a
                        // 400x300 window and a 1024x768 screen: 1300 > 1024 gives X 468, and 800 >
                        // 768 gives Y 168.
                        if (pntClickLocation.X + mOrigSpotWindowsWidth > ScreenWidth)
                        {
                            pntClickLocation.X = pntClickLocation.X - mOrigSpotWindowsWidth - CurrLabel.Width;
                        }
                        if (pntClickLocation.Y + mOrigSpotWindowsHeight > ScreenHeight)
                        {
                            pntClickLocation.Y = pntClickLocation.Y - mOrigSpotWindowsHeight - CurrLabel.Height;
                        }

                        // The stored original size is reapplied here, so the window opens at
                        // mOrigSpotWindowsWidth by mOrigSpotWindowsHeight however it was resized
                        // before.
                        SpotWindow.SetDesktopBounds(pntClickLocation.X, pntClickLocation.Y, mOrigSpotWindowsWidth, mOrigSpotWindowsHeight);
                        SpotWindow.Visible = true;
                        SpotWindow.Show();
                        SpotWindow.BringToFront();

                        // Passes the values cameraSelected collected; strCurrZerverIP is set there
                        // only for video servers.
                        SpotWindow.showCamera(strCurrZerverIP, siCamIndex, CURRCAMERANAME, currCameraBrand, "", strUserName, strPassword, false, bPTZ, bUseIpp, bMegaPixelCamera, iFishEyeCam);
                    }

                }
            }
        }

        /// <summary>
        /// Resets every label in slLabelList to a transparent background, then marks the focused
        /// label with MidnightBlue.
        /// </summary>
        private void lblMapTag_GotFocus(object sender, System.EventArgs e)
        {
            foreach (string strKey in slLabelList.Keys)
            {
                ((Label)slLabelList[strKey]).BackColor = System.Drawing.Color.Transparent;
                ((Label)slLabelList[strKey]).ForeColor = System.Drawing.Color.Black;
            }

            ((Label)sender).BackColor = System.Drawing.Color.MidnightBlue;
            ((Label)sender).ForeColor = System.Drawing.Color.Black;
        }

        /// <summary>
        /// When focus leaves the current label, it keeps a DimGray background so the selection
        /// stays visible; any other label goes transparent.
        /// </summary>
        private void lblMapTag_LostFocus(object sender, System.EventArgs e)
        {
            if (CurrLabel.Equals((Label)sender))
            {
                ((Label)sender).BackColor = System.Drawing.Color.DimGray;
            }
            else
            {
                ((Label)sender).BackColor = System.Drawing.Color.Transparent;
            }
            ((Label)sender).ForeColor = System.Drawing.Color.Black;
        }

        /// <summary>
        /// Builds a device label with empty text, wires it to the handlers in this file and sets
        /// its image through setDeviceImage. It picks a context menu by device type and mode, then
        /// registers the label in slLabelList under psCameraId. Any exception is reported through
        /// showError, and null is returned instead of a label.
        /// </summary>
        private Label createLabel(LorlaTra.CamData.DeviceType enumDeviceType, string psCameraId, int iDirection, string sPTZ)
		{

            try
            {
			    // slLabelList is created on first use.
			    if (slLabelList == null)
			    {
				    slLabelList = new SortedList();
			    }

			    Label newLabel = new System.Windows.Forms.Label();

			    newLabel.DoubleClick += new System.EventHandler(lblMapTag_DoubleClick);
			    newLabel.Click += new System.EventHandler(lblMapTag_Click);
			    newLabel.MouseDown += new System.Windows.Forms.MouseEventHandler(lblMapTag_MouseDown);
			    newLabel.LostFocus += new System.EventHandler(lblMapTag_LostFocus);
			    newLabel.MouseUp += new System.Windows.Forms.MouseEventHandler(lblMapTag_MouseUp);
			    newLabel.MouseMove += new System.Windows.Forms.MouseEventHandler(lblMapTag_MouseMove);
			    newLabel.GiveFeedback += new System.Windows.Forms.GiveFeedbackEventHandler(cameraDrag_GiveFeedback);
			    newLabel.GotFocus +=new EventHandler(lblMapTag_GotFocus);
                // Text starts empty; showCameraDescription fills it from AccessibleName when
                // descriptions are shown.
                newLabel.Text = "";
                newLabel.BackColor = System.Drawing.Color.Transparent;
			    newLabel.ForeColor = System.Drawing.Color.Black;
                // The font is taken from lblDummy, so all device labels share one font.
                newLabel.Font = lblDummy.Font;
			    setDeviceImage(enumDeviceType, iDirection, sPTZ, newLabel, false, psCameraId);
                
			    newLabel.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
			    newLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;


			    if (enumDeviceType.Equals(LorlaTra.CamData.DeviceType.Camera))
			    {
				    if (IsMapReader)
				    {
					    newLabel.ContextMenu = this.ctxtmnuLblReader;
					    if (ZViewMode == true)
						    this.mnuListCameraMaps.Visible = false;
				    
				    }
				    else
				    {
					    // A camera marked PTZYES or given the PTZ direction gets the menu without
					    // direction items; other cameras get the full creator menu.
					    if(sPTZ.Equals(PTZYES) || iDirection.Equals((int)LorlaTra.CamData.AngleOfView.PTZ))
					    {
						    newLabel.ContextMenu = this.mnuLblCreatorNoDir;
						    setDefaultDeviceLblCtxtMenu();
					    }
					    else
					    {
						    newLabel.ContextMenu = this.ctxtmnuLblCreator;
					    }
				    }
			    }
			    else
				    if (enumDeviceType.Equals(LorlaTra.CamData.DeviceType.DoorReader))
				    {
					    // Door readers always get the menu without direction items.
					    newLabel.ContextMenu = this.mnuLblCreatorNoDir;
				    }
			
                // SortedList.Add throws for an id already present; the catch below then reports it
                // and the method returns null.
                slLabelList.Add(psCameraId, newLabel);
			    return newLabel;

            }
            catch (Exception ex)
            {
                showError("CreateLabel", ex);
            }
            return null;
		}

		/// <summary>
		/// Creates a draggable link picture that shows picLink's image and uses mnuMapLink as its
		/// context menu. Its Tag comes from the count of pictures created so far: with two in
		/// alPicList, the new Tag is MAPLINK3. The picture goes into alPicList but not onto picMap;
		/// the caller places it.
		/// </summary>
		private System.Windows.Forms.PictureBox createMapLink()
		{
			if (alPicList == null)
			{
				alPicList = new ArrayList();
			}
			
			System.Windows.Forms.PictureBox pboxLink = new System.Windows.Forms.PictureBox();
			
			pboxLink.MouseDown += new System.Windows.Forms.MouseEventHandler(picMapLink_MouseDown);
			pboxLink.MouseMove += new System.Windows.Forms.MouseEventHandler(picMapLink_MouseMove);
			pboxLink.Tag = "MAPLINK" + (alPicList.Count+1).ToString();
			pboxLink.BackColor = System.Drawing.Color.Transparent;
			pboxLink.Image = picLink.Image;
			// AutoSize makes the box take the size of its image.
			pboxLink.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			pboxLink.ContextMenu =this.mnuMapLink;

			alPicList.Add(pboxLink);
			
			return pboxLink;
		}

		/// <summary>
		/// Arms a drag from the palette icon for the left button only.
		/// </summary>
		private void picLink_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			bpicMouseDown = (e.Button == MouseButtons.Left ? true : false);
		}

		private void picLink_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (bpicMouseDown)
			{
				if (IsMapReader.Equals(false))
				{
					// With the Copy effect the icon stays in the palette, and the drop creates a
					// new link picture.
					picLink.DoDragDrop(picLink.Image, DragDropEffects.Copy);
				}
                else
                    showMessageBox(ERR_READERMODE);
			}
			// The flag is cleared after every move, so one press starts at most one drag.
			bpicMouseDown = false;
		}

		/// <summary>
		/// Shows a pressed border and arms the drag for the left button; lblMapLink_Leave restores
		/// the flat border.
		/// </summary>
		private void lblMapLink_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			lblMapLink.BorderStyle = BorderStyle.Fixed3D;
			bpicMouseDown = (e.Button == MouseButtons.Left ? true : false);
		}

		private void lblMapLink_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (bpicMouseDown)
			{
				bpicMouseDown = false;
				if (IsMapReader.Equals(false))
				{
                    // Starts a Move drag but still sends picLink's image, so the drop is handled
                    // as a new link, like the palette drag.
                    lblMapLink.DoDragDrop(picLink.Image, DragDropEffects.Move);
				}
                else
                    showMessageBox(ERR_READERMODE);
			}
		}
		
		private void lblMapLink_Leave(object sender, System.EventArgs e)
		{
            lblMapLink.BorderStyle = BorderStyle.None;
		}
		
		/// <summary>
		/// Records the pressed link as CurrPicBox, which the link menu handlers act on, and arms a
		/// drag for the left button only.
		/// </summary>
		private void picMapLink_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			CurrPicBox = (PictureBox)sender;
			if (e.Button == MouseButtons.Left)
			{
				bpicMouseDown = true;
			}
			else
			{
				bpicMouseDown = false;
			}
		}

		private void picMapLink_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
			if (bpicMouseDown)
			{
				bpicMouseDown = false;
				// The PictureBox itself is the drag data, so picMap_DragDrop moves it rather than
				// creating a new link.
				if (IsMapReader.Equals(false))
				{
                    ((PictureBox)sender).DoDragDrop((System.Windows.Forms.PictureBox)sender, DragDropEffects.Move);
				}
			}
		}

		/// <summary>
		/// After confirmation, removes the current device label from slAssignedDevices,
		/// slLabelList, alCameraIdList, cmbCameras and picMap, and marks the map as modified.
		/// </summary>
		private void mnuDelete_Click(object sender, System.EventArgs e)
		{
            String strKey;
            DialogResult dialogResult = showQueryMessageBox("Delete Device " + CurrLabel.AccessibleName + "?");

			if (dialogResult == DialogResult.Yes)
			{
				// For a label with a Tag, the key comes from the device table entry found through
				// the selected treeCamera node, which cameraSelected set to this label's node;
				// otherwise the label's own id is used.
				if(CurrLabel != null && CurrLabel.Tag != null)    			
				{
					LorlaTra.CamData.DeviceInfo objSelectedDeviceData = (LorlaTra.CamData.DeviceInfo)CurrLabel.Tag;
					Hashtable htDevicetList =  ((LorlaTra.CamData.ServerInfo)htServerList[objSelectedDeviceData.ControllerIP]).getDevices();
					LorlaTra.CamData.DeviceInfo currDeviceInfo = ((LorlaTra.CamData.DeviceInfo)htDevicetList[(Int16.Parse(((ZTreeViewControl.ZTreeNode)((System.Windows.Forms.TreeView)treeCamera).SelectedNode).NodeValue.ToString()))]);
					strKey = currDeviceInfo.DeviceId;
				}
				else
					strKey = CurrLabel.AccessibleDescription;

				slAssignedDevices.Remove(strKey);
				slLabelList.Remove(strKey);
				// Removing by combo index relies on alCameraIdList and cmbCameras being filled in
				// the same order. It runs before the combo item is removed, so the index still
				// points at this device.
				alCameraIdList.RemoveAt(cmbCameras.SelectedIndex);
				cmbCameras.Items.Remove(CurrLabel.AccessibleName);
				this.picMap.Controls.Remove(CurrLabel);
				bSave = true;
			}
		}

		/// <summary>
		/// After confirmation, clears every device collection and removes each label in slLabelList
		/// from picMap. CurrLabel is set to null so no handler keeps acting on a removed label.
		/// </summary>
		private void deleteAllDevices()
		{
			DialogResult dialogResult= showQueryMessageBox("Delete All Devices in map " + objMapInfo.getMapCaption() + "?");
				
			if (dialogResult == DialogResult.Yes)
			{
				CurrLabel = null;
				slAssignedDevices.Clear();
				alCameraIdList.Clear();
				cmbCameras.Items.Clear();

				// Labels are removed from picMap from the last index down; slLabelList itself is
				// cleared afterwards.
				for (int index=slLabelList.Count-1;index>=0;index--)
				{
					this.picMap.Controls.Remove((Label)slLabelList.GetByIndex(index));
				}
				slLabelList.Clear();
				bSave = true;
			}

		}

		/// <summary>
		/// Passes the monitor menu click on to OnMonitorCamera_Clicked.
		/// </summary>
		private void mnuMonitor_Click(object sender, System.EventArgs e)
		{
			OnMonitorCamera_Clicked();
		}

		/// <summary>
		/// Links CurrPicBox to a map file the user picks. Any existing link is undone first; then
		/// the file's map collection is read and each map in it is added to htMapList. Finally the
		/// link takes the main map's caption and id.
		/// </summary>
		private void mnuLinkMap_Click(object sender, System.EventArgs e)
		{
			try
			{
                LorlaTra.Map.MapLinkInfo objLinkInfo = (LorlaTra.Map.MapLinkInfo) slAssignedMapLinks[(CurrPicBox.Tag)];

                System.Windows.Forms.OpenFileDialog dlgOpenFile = new System.Windows.Forms.OpenFileDialog();
                dlgOpenFile.Title = "Select the Map for Linking";
				// FILEXTN is the only extension the dialog filter allows.
				dlgOpenFile.Filter = "Renvenor Map File (*." + FILEXTN + ")|*." + FILEXTN;

				if (dlgOpenFile.ShowDialog() == DialogResult.OK)
				{
					using (Stream strmReadStream = dlgOpenFile.OpenFile())
					if (strmReadStream != null)
					{
                        // An existing link's map is removed and the link reset before the new file
                        // is read, so a later failure leaves the link unlinked.
                        if (objLinkInfo.getMapId() != null)
                        {
                            removeMapObject((LorlaTra.Map.MapInfo)htMapList[(objLinkInfo.getMapId())]);
                            objLinkInfo.setMapId(null);
                            objLinkInfo.setLinkName("Not Linked");
                            toolTipText.SetToolTip(CurrPicBox, objLinkInfo.getLinkName());
                        }

						LorlaTra.Map.MapCollectionInfo mapCollectionInfo = new LorlaTra.Map.MapCollectionInfo();
						Hashtable htLinkedMapList = new Hashtable();
                        LorlaTra.Map.MapInfo mapInfo = new LorlaTra.Map.MapInfo();
						// MapFileBinder is set as the formatter's Binder, so type resolution
						// during Deserialize goes through it.
						IFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter() { Binder = new MapFileBinder() };
						
						try
						{
							// The first 100 bytes of the file are read and discarded, so
							// deserialization starts right after them.
							byte[] dataBuffer = new byte[100];
							strmReadStream.Read(dataBuffer, 0, dataBuffer.Length);
							mapCollectionInfo = (LorlaTra.Map.MapCollectionInfo) formatter.Deserialize(strmReadStream);
							htLinkedMapList = mapCollectionInfo.getMapList();

						}
						catch (Exception ex)
						{
							// On any read error the stream is closed and the method returns
							// without adding a map.
							strmReadStream.Close();
							showError(ex.ToString());
							return;
						}

						mapInfo = (LorlaTra.Map.MapInfo)htLinkedMapList[mapCollectionInfo.getMainMapId()];
						
						// When htMapList is null, nothing is added and the link keeps no map.
						if (htMapList != null)
						{
							// Every key is checked before any map is added, so a single clash
							// rejects the whole file and leaves htMapList unchanged.
							foreach (string strKey in htLinkedMapList.Keys)
							{                                
                                if (htMapList.ContainsKey(strKey))
								{
										showError("Map with this map key exists, map not linked");
										return;
								}
							}

							foreach (string strKey in htLinkedMapList.Keys)
							{
                                LorlaTra.Map.MapInfo objLinkedMapInfo = new LorlaTra.Map.MapInfo();
                                objLinkedMapInfo = (LorlaTra.Map.MapInfo)htLinkedMapList[strKey];
	
								// Maps are added under their getMapIdentifier value, while the
								// clash check above used the file's table keys.
								htMapList.Add(objLinkedMapInfo.getMapIdentifier(),objLinkedMapInfo);
							}

							bSave = true;
							objLinkInfo.setLinkName(mapInfo.getMapCaption());
                            toolTipText.SetToolTip(CurrPicBox,mapInfo.getMapCaption());
							objLinkInfo.setMapId(mapInfo.getMapIdentifier());

							// After the refresh, the tree selection is set back to the current
							// map.
							mnuRefresh_Click(sender, e);

							((TreeView)treeViewMapList.ZTreeView1).SelectedNode = (TreeNode)treeViewMapList.ZTreeView1.Find(objMapInfo.getMapIdentifier());

						}
					}
				}
			}
			catch
                (Exception ex)
			{
                showError("mnuLinkMap_Click",ex);
            }
		}

		/// <summary>
		/// Switches the view to the map linked by CurrPicBox: all picMap children are cleared, the
		/// linked map is loaded with setMapObject, and its tree node is selected.
		/// </summary>
		private void mnuEditLinkedMap_Click(object sender, System.EventArgs e)
		{
            LorlaTra.Map.MapLinkInfo objMapLinkInfo = (LorlaTra.Map.MapLinkInfo) slAssignedMapLinks[(CurrPicBox.Tag.ToString())];
			if (objMapLinkInfo.getMapId() != null)
			{
					picMap.Controls.Clear();
                    setMapObject((LorlaTra.Map.MapInfo) htMapList[(objMapLinkInfo.getMapId())]);

					treeViewMapList.TreeView_SelectedNode = (TreeNode)treeViewMapList.ZTreeView1.Find(objMapLinkInfo.getMapId());
			}
			else
				showError("No Linked Map Found");
		}

		private void ctxtmnuDeleteMap_Click(object sender, System.EventArgs e)
		{
            TreeNode currnode = ((TreeView)treeViewMapList.ZTreeView1).SelectedNode;

            // A node without a Parent, the tree root, cannot be deleted here and gets an error
            // instead.
            if ((currnode != null) && (currnode.Parent != null))
            {
                DialogResult dialogResult = showQueryMessageBox("Delete Map " + objMapInfo.getMapCaption() + "?");

                if (dialogResult == DialogResult.Yes)
                {
                    // The map is found by the node's Tag, and the map tree is rebuilt afterwards.
                    removeMapObject((LorlaTra.Map.MapInfo)htMapList[currnode.Tag]);

                    generateMapListTree();
                }
            }
            else
                PelneMex.CommonLib.showError(CTRLNAME, "Cannot delete map " + objMapInfo.getMapCaption());
        }

		/// <summary>
		/// Replaces the image both on screen and in the selected map's MapInfo; the labels and
		/// links on picMap are left in place.
		/// </summary>
		private void ctxtmnuReplaceImage_Click(object sender, System.EventArgs e)
		{
			TreeNode currnode = ((TreeView)treeViewMapList.ZTreeView1).SelectedNode;
			
			if (currnode != null)
			{
				Image img = getImageFileInput("Select a Picture to replace the current image");

				if (img != null)
				{
					bSave = true;
					picMap.Image = img;
					((LorlaTra.Map.MapInfo)htMapList[currnode.Tag]).setMap(img);
				}
			}     
		}

		/// <summary>
		/// Asks to delete devices only when slLabelList holds labels; otherwise an error naming the
		/// current map is shown.
		/// </summary>
		private void ctxtmnuDeleteAllDevices_Click(object sender, System.EventArgs e)
		{
			TreeNode currnode = ((TreeView)treeViewMapList.ZTreeView1).SelectedNode;
			
			if (currnode != null)
			{
				if (slLabelList != null && slLabelList.Count > 0)
				{
					deleteAllDevices();
				}
				else
					PelneMex.CommonLib.showError(CTRLNAME, "No Devices to delete in map " + objMapInfo.getMapCaption());
			}     
		}

		/// <summary>
		/// The prompt shows the link's tooltip, which is the linked map's caption or Not Linked.
		/// </summary>
		private void mnuDeleteLink_Click(object sender, System.EventArgs e)
		{
            DialogResult dialogResult = showQueryMessageBox("Delete link " + toolTipText.GetToolTip(CurrPicBox) + "?");

			if (dialogResult == DialogResult.Yes)
			{
				removeCurrMap();

				this.picMap.Controls.Remove(CurrPicBox);

				mnuRefresh_Click(sender, e);
				treeViewMapList.TreeView_SelectedNode = (TreeNode)treeViewMapList.ZTreeView1.Find(objMapInfo.getMapIdentifier());
			}
		}

        /// <summary>
        /// Removes CurrPicBox's entry from slAssignedMapLinks and, if the link had a map, also
        /// removes that map through removeMapObject.
        /// </summary>
        private void removeCurrMap()
        {
            LorlaTra.Map.MapLinkInfo objMapLinkInfo = (LorlaTra.Map.MapLinkInfo) slAssignedMapLinks[(CurrPicBox.Tag.ToString())];
			if (objMapLinkInfo.getMapId() == null)
			{
				slAssignedMapLinks.Remove(CurrPicBox.Tag);
			}
			else
			{
				slAssignedMapLinks.Remove(CurrPicBox.Tag);
				removeMapObject((LorlaTra.Map.MapInfo)htMapList[(objMapLinkInfo.getMapId())]);
			}
        }

        private void chkCameraDesc_CheckedChanged(object sender, System.EventArgs e)
        {
            
        }

        /// <summary>
        /// Shows or hides each device label's caption by copying AccessibleName into Text or
        /// clearing it; if slLabelList is null, nothing happens.
        /// </summary>
        private void showCameraDescription(bool bShow)
        {
            if (slLabelList != null)
            {
                if (bShow)
                {
                    for (int index = 0; index < slLabelList.Count; index++)
                    {
                        Label lblControl = (Label)slLabelList.GetByIndex(index);
                        lblControl.Text = lblControl.AccessibleName;
                    }
                }
                else
                {
                    for (int index = 0; index < slLabelList.Count; index++)
                    {
                        Label lblControl = (Label)slLabelList.GetByIndex(index);
                        lblControl.Text = "";
                    }
                }
            }

            
        }

        /// <summary>
        /// Reloads only when btreeMapListClicked is set, and clears it first. Selections made
        /// without setting the flag, such as the SelectedNode assignments after linking, therefore
        /// do not reload the map.
        /// </summary>
        private void treeViewMapList_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
	    {
			if (btreeMapListClicked)
			{
				btreeMapListClicked = false;
				// Clearing picMap's children drops the previous map's labels and links before
				// setMapObject loads the selected map.
				picMap.Controls.Clear();

				setMapObject((LorlaTra.Map.MapInfo) htMapList[e.Node.Tag]);
				OntreeMapList_Selected(e.Node.Tag.ToString());
				// If a device was current, it is selected again by id after the new map is loaded.
				if (CurrLabel != null)
				{
					setCurrentCamera(CurrLabel.AccessibleDescription);
				}

				//Set Map list to default font not bold, before selecting the next and old one.
				treeViewMapList.setNodeToDefaultFont(e.Node);
			}
		}
    }
}
