/*
 * Exposes the map control's outward events and its configuration properties. Each On method raises
 * its event only when a handler is attached, so with no subscribers it does nothing. Several
 * raisers pass the control's current camera fields (server IP, camera index, name, brand, frame
 * rate, PTZ flag, credentials, megapixel and fish-eye values) instead of arguments, so those
 * fields must be set before the event fires. Most properties store a field and push the value into
 * a child control. IsMapReader switches between a read-only layout and an editing layout and then
 * reloads the map, and CustomImageXmlPath loads per-direction custom camera image paths from XML,
 * or writes a blank template when the file is missing. A Load Camera click runs
 * OnLoadCameraClicked and then loadDevices, which calls init and enables the map buttons.
 */
using System;
using System.Drawing;
using System.IO;
using System.ComponentModel;
using System.Windows.Forms;
using System.Xml;
using System.Security.Principal;
using System.Runtime.InteropServices;
using System.Text;

using AlertToolsCommon;
using ZButton;

namespace CreateMapActivex
{
	public partial class MapCreator : System.Windows.Forms.UserControl
	{
		
		/// <summary>
		/// Forwards the sender given by the caller to the handlers.
		/// </summary>
		[Category("Action"), Description("Fires when a menu Play Live Video is Selected.")]
		public event TreeLiveVideoClickedHandler TreeLiveVideoClicked ;
		protected virtual void OnTreeLiveVideo_Clicked(Object sender)
		{
			if ( TreeLiveVideoClicked!=null ) 
				TreeLiveVideoClicked( sender );
		}

		[Category("Action"), Description("Fires when the LoadCamera button is clicked.")]
		public event LoadCameraClickedHandler LoadCameraClicked ;
		/// <summary>
		/// Image loading happens only when a handler is attached. Standard images load when
		/// bCustomImage is false, and custom images load otherwise. The method then returns the
		/// handler's result, which with several subscribers is the last one's. Any exception from
		/// loading or from the handler is shown as a missing-image error and yields false. With no
		/// handler, nothing is loaded and the result is false.
		/// </summary>
		protected virtual bool OnLoadCameraClicked()
		{
			if ( LoadCameraClicked != null )
			{
				try
				{
					if (bCustomImage.Equals(false))
					{
						LoadDeviceImages();
					}
					else
					{
						LoadCustomImages();
					}

					// This runs before the handler is invoked, so the button stays enabled even
					// when the handler throws and the method returns false.
					btnLoadMap.Enabled = true;

					// The handler is called inside the try, so its own exceptions are also
					// reported as a missing-image error.
					return LoadCameraClicked();
				}
				catch
				{
					showError("Image Not Found in the Specified Path");
				}
			}
			return false;
		}
		
		[Category("Action"), Description("Fires when the NewMap button is clicked.")]
		public event NewMapClickedHandler NewMapClicked ;
		protected virtual void OnNewMapClicked()
		{
			if ( NewMapClicked!=null )
			{
				NewMapClicked();
			}
		}
		
		[Category("Action"), Description("Fires when the EditMap/LoadMap button is clicked.")]
		public event LoadMapClickedHandler LoadMapClicked ;
		protected virtual void OnLoadMapClicked()
		{
			if ( LoadMapClicked!=null )
			{
				LoadMapClicked();
			}
		}
		
		[Category("Action"), Description("Fires when the SaveMap button is clicked.")]
		public event SaveMapClickedHandler SaveMapClicked ;
		protected virtual void OnSaveMapClicked()
		{
			if ( SaveMapClicked!=null )
			{
				SaveMapClicked();
			}
		}
		
		/// <summary>
		/// The drag and click events below carry no arguments, so handlers must read whatever state
		/// they need from the control itself.
		/// </summary>
		[Category("Action"), Description("Fires when starting to Drag an Item in Camera Tree View Control")]
		public event treeCamItemDragHandler treeCamItemDragged ;
		protected virtual void OntreeCamItemDragged()
		{
			if ( treeCamItemDragged!=null )
			{
				treeCamItemDragged();
			}
		}
		
		[Category("Action"), Description("Fires when Drag Enters in the picMap Control")]
		public event picMapDragEnterHandler picMapDragEntered ;
		protected virtual void OnpicMapDragEntered()
		{
			if ( picMapDragEntered!=null )
			{
				picMapDragEntered();
			}
		}
		
		[Category("Action"), Description("Fires when Drag Drop happens in PicMap Picture Control")]
		public event picMapDragDropHandler picMapDragDropped ;
		protected virtual void OnpicMapDragDropped()
		{
			if ( picMapDragDropped!=null )
			{
				picMapDragDropped();
			}
		}
		public event picMapClickedHandler picMapClicked ;
		protected virtual void OnpicMapClicked()
		{
			if ( picMapClicked!=null )
			{
				picMapClicked();
			}
		}
		
		[Category("Action"), Description("Fires when a menu Play Live Video is Selected.")]
		public event PlayLiveVideoClickedHandler PlayLiveVideoClicked;
		protected virtual void OnPlayLiveVideo_Clicked(Object sender)
		{
			if ( PlayLiveVideoClicked!=null )
			{
				PlayLiveVideoClicked(sender);
			}
		}

		[Category("Action"), Description("Fires when a menu Large Video is Selected.")]
		public event MonitorCameraClickedHandler MonitorCameraClicked ;
		/// <summary>
		/// All arguments are the control's current fields, so the values sent are whatever
		/// CURRZERVERIP, CURRCAMERANAME and the other setters last stored.
		/// </summary>
		protected virtual void OnMonitorCamera_Clicked()
		{
			if(MonitorCameraClicked != null) 
				MonitorCameraClicked(strCurrZerverIP, siCamIndex, currCameraName,currCameraBrand,siFrameRate, bPTZ, strUserName, strPassword, bMegaPixelCamera,iFishEyeCam) ;			    
		}
		
		[Category("Action"), Description("Fires when full screen button on hover window is clicked")]
		public event SpotWindowFullScreenClickedHandler SpotWindowFullScreenClicked ;
		/// <summary>
		/// Of the parameters, only psServerName and bPTZ reach the handlers. The parameter bPTZ
		/// hides the field of the same name. Every other value comes from the control's fields.
		/// Both SpotWindowFullScreenClicked and LargeVideoClicked are raised, each only if it has
		/// subscribers.
		/// </summary>
		public virtual void OnSpotWindowFullScreen_Clicked(string psServerIP, int piCamIndex, string psCameraName, string psCameraBrand,string psServerName,string pstrUsrName, string pstrPwd, bool bRemote, bool bPTZ, bool pbUseIpp, bool pbMegaPixelCamera, int piFishEyeCam)
		{
			if ( SpotWindowFullScreenClicked!=null ) 
				SpotWindowFullScreenClicked(strCurrZerverIP, siCamIndex, currCameraName,currCameraBrand,siFrameRate, bPTZ, psServerName,strUserName, strPassword, bMegaPixelCamera,iFishEyeCam);

			// In this event's argument order, the server name comes before the frame rate, and the
			// codec is added at the end. Here the server name is the psServerName argument, not
			// the strCurrServerName field used by OnLargeVideo_Clicked.
			if(LargeVideoClicked != null)
				LargeVideoClicked(strCurrZerverIP, siCamIndex, currCameraName, currCameraBrand, psServerName, siFrameRate, bPTZ,strUserName, strPassword,  bMegaPixelCamera, iFishEyeCam,CurrCodec);	
		}
		
		[Category("Action")]
		public event MapEventHandler MapEventInvoked;
		/// <summary>
		/// A general-purpose event: the EnumMapEvent says what happened, and value is an untyped
		/// payload whose type depends on that event.
		/// </summary>
		protected virtual void OnMapEvent_Invoked(EnumMapEvent mapEvent, object value) 
		{
			if ( MapEventInvoked != null )
			{
				MapEventInvoked(mapEvent, value);
			}
		}

		[Category("Action"), Description("Fires when a Camera is Doubleclicked.")]
		public event CameraDblClickedHandler CameraDblClicked ;
		protected virtual void OnCamera_DblClicked(object sender, System.EventArgs e)
		{
			if (CameraDblClicked != null) CameraDblClicked(sender, e);
		}
		
		[Category("Action"), Description("Fires when a treeMapList is Selected.")]
		public event treeMapListSelectedHandler TreeMapListSelected ;
		protected virtual void OntreeMapList_Selected(string psMapId)
		{
			if (TreeMapListSelected != null) TreeMapListSelected(psMapId);
		}

		[Category("Action"), Description("Fires when the menu ListCameraMaps is Selected.")]
		public event ListCameraMapsClickedHandler ListCameraMapsClicked;
		protected virtual void OnListCameraMaps_Clicked(Object sender)
		{
			if ( ListCameraMapsClicked!=null ) ListCameraMapsClicked(sender);
		}
		
		[Category("Action"), Description("Fires when a menu Acknowledge Alert is Selected.")]
		public event AckAlertClickedHandler AckAlertClicked;
		protected virtual void OnAckAlert_Clicked(Object sender)
		{
			if ( AckAlertClicked!=null ) AckAlertClicked(sender);
		}

		[Category("Action"), Description("Fires when a menu Large Video is Selected.")]
		public event LargeVideoClickedHandler LargeVideoClicked;
		/// <summary>
		/// Sends the stored strCurrServerName field as the server name, along with CurrCodec.
		/// </summary>
		protected virtual void OnLargeVideo_Clicked()
		{
			if(LargeVideoClicked != null) LargeVideoClicked(strCurrZerverIP,siCamIndex, currCameraName,currCameraBrand,strCurrServerName, siFrameRate, bPTZ, strUserName, strPassword, bMegaPixelCamera,iFishEyeCam, CurrCodec);			    
		}
		
		[Category("Action"), Description("Fires when the Zoom In  button is Clicked.")]
		public event ZoomInClickedHandler ZoomInClicked;
		protected virtual  void OnZoomIn_Clicked()
		{
			if ( ZoomInClicked!=null ) ZoomInClicked();
		}

		[Category("Action"), Description("Fires when the Zoom Out  button is Clicked.")]
		public event ZoomOutClickedHandler ZoomOutClicked;
		protected virtual  void OnZoomOut_Clicked()
		{
			if ( ZoomOutClicked!=null ) ZoomOutClicked();
		}



		#region Properties

		public string CURRZERVERIP 
		{
			get{return this.strCurrZerverIP;}
			set{this.strCurrZerverIP = value;} 
		}

		public string CURRCAMERANAME 
		{
			get{return currCameraName;}
			set{currCameraName = value;} 
		}

		public string CAM_DRAG_CURSOR_FILE
		{
			get
			{
				return strCURSOR_FILE;
			}
			set
			{
				strCURSOR_FILE = value;
			}
		}
		
		/// <summary>
		/// Besides storing the rate, the setter pushes it to the live video control with a first
		/// argument of 0. The getter only returns the stored field.
		/// </summary>
		public Int16 VideoFrameRate
		{ 
			set 
			{ 
				siFrameRate = value;
				vcLiveVideo.updateCamFPS(0,value); 
			}
			get{return siFrameRate;}
		}
		
		public int ViewerType
		{
			set{iCurrVideoViewer	= value;}
			get{return iCurrVideoViewer;}
		}

		/// <summary>
		/// Setting true first runs checkForSaveMap. If bSave is still false, the editing controls
		/// are hidden and the reader layout is applied. If bSave is true, the setter reverts the
		/// field to false and leaves without reloading. Setting false restores the editing layout.
		/// Every path that gets past the save check ends by reloading sMapFileName.
		/// </summary>
		public bool IsMapReader
		{
			set
			{
				bIsMapReader = value;
				if(bIsMapReader.Equals(true))
				{	
					checkForSaveMap();
					if(bSave.Equals(false))
					{
						panelPicTopDetails.Visible = false;
						lblToolBox.Visible = false;
						lblMapLink.Visible = false;
						// The toolbox and the live video view are moved up by the combined height
						// of the two labels just hidden. For example, with 20-pixel labels the
						// toolbox becomes 218 - 40 = 178 and the video top becomes 60 - 40 = 20.
						panelToolBox.Height = 218 - (lblToolBox.Height + lblMapLink.Height);
						this.vcLiveVideo.Top = 60 - (lblToolBox.Height + lblMapLink.Height);
						mnuLinkMap.Visible = false;
						mnuEditLinkedMap.Text = "Show Linked Map";
						mnuDeleteLink.Visible = false;
						btnNewMap.Visible = false;
						btnEditMap.Visible = false;
						btnSaveMap.Visible = false;
						btnLoadMap.Visible = true;
						btnClearMap.Visible = true;
						panelPicBox.BackColor = Color.White;
						// The three map-list context menu items are enabled in reader mode and
						// disabled in editing mode.
						treeViewMapList.editContextMenu(ctxtmnuDeleteMap,ZTreeViewSearch.ztvSearchCtrl.EOperation.Enable);
						treeViewMapList.editContextMenu(ctxtmnuReplaceMapImage,ZTreeViewSearch.ztvSearchCtrl.EOperation.Enable);
						treeViewMapList.editContextMenu(ctxtmnuDeleteAllDevices,ZTreeViewSearch.ztvSearchCtrl.EOperation.Enable);
					}
					else
					{
						// The field was set to true above, so it is reset here to keep the getter
						// in step with the unchanged editing layout. Returning skips the loadMap
						// call below.
						this.bIsMapReader=false;
						return;
					}
				}
				else
				{
					panelPicTopDetails.Visible = true;
					lblToolBox.Visible = true;
					lblMapLink.Visible = true;
					// The reader branch never hides panelMapCmdBtn, but this branch makes sure it
					// is shown.
					panelMapCmdBtn.Visible = true;
					// These are the full sizes that the reader branch reduces by the label
					// heights.
					panelToolBox.Height = 218;
					this.vcLiveVideo.Top = 60;
					mnuLinkMap.Visible = true;
					mnuEditLinkedMap.Text = "Edit Linked Map";
					mnuDeleteLink.Visible = true;
					btnNewMap.Visible = true;
					btnEditMap.Visible = true;
					btnSaveMap.Visible = true;
					btnLoadMap.Visible = false;
					btnClearMap.Visible = false;
					panelPicBox.BackColor = Color.DarkGray;
					treeViewMapList.editContextMenu(ctxtmnuDeleteMap,ZTreeViewSearch.ztvSearchCtrl.EOperation.Disable);
					treeViewMapList.editContextMenu(ctxtmnuReplaceMapImage,ZTreeViewSearch.ztvSearchCtrl.EOperation.Disable);
					treeViewMapList.editContextMenu(ctxtmnuDeleteAllDevices,ZTreeViewSearch.ztvSearchCtrl.EOperation.Disable);
				}
				// Reloads the current map file so it is shown with the layout just chosen.
				loadMap(sMapFileName);

			}
			get{return bIsMapReader;}
		}

		public bool ZViewMode
		{
			set{bZViewMode = value;}
			get{return bZViewMode;}
		}

		public bool OVMode
		{
			set{bOVMode = value;}
			get{return bOVMode;}
		}
		
		public bool ShowLeftPanel
		{
			set
			{
				bShowLeftPanel = value;
				panelLeft.Visible = bShowLeftPanel;
			}
			get{return bShowLeftPanel;}
		}
		
		public bool ShowLivePanel
		{
			set
			{
				bShowLivePanel = value;
				panelToolBox.Visible = bShowLivePanel;
			}
			get{return bShowLivePanel;}
		}
		
		public bool ShowSpot
		{
			set
			{
				bShowSpot = value;
				chkShowSpot.Checked = value;
			}
			get{return bShowSpot;}
		}
		
		public bool HotTrackCameraTree
		{
			set
			{
				bEnableHotTrackOnCameraTree = value;
			}
			get{return bEnableHotTrackOnCameraTree;}
		}

		public System.Drawing.Color treeCameraBackColor 
		{
			set{treeCamera.BackColor = value;}
			get{return treeCamera.BackColor;}
		}

		public System.Drawing.Color picMapBackColor 
		{
			set{picMap.BackColor = value;}
			get{return picMap.BackColor;}
		}

		public System.Drawing.Color EditMapBackColor 
		{
			set{btnEditMap.BackColor = value;}
			get{return btnEditMap.BackColor;}
		}

		public System.Drawing.Color SaveMapBackColor 
		{
			set{btnSaveMap.BackColor = value;}
			get{return btnSaveMap.BackColor;}
		}

		/// <summary>
		/// The three button panels are recoloured for any value before the switch runs. A value
		/// with no case below gets only that recolouring, but is still stored. enumTheme is
		/// assigned last.
		/// </summary>
		[DefaultValue(typeof(ZButton.ZButton.ThemeColor),"Charcoal")]
		public ZButton.ZButton.ThemeColor THEME      
		{
			get	{return enumTheme;}
			set
			{
				ZButtonHelper.changeButtonColor(panelCameraCmdBtn,value);
				ZButtonHelper.changeButtonColor(panelMapCmdBtn,value);
				ZButtonHelper.changeButtonColor(panelVideoCmdBtn,value);

				switch (value)
				{
					case ZButton.ZButton.ThemeColor.None: 
						panelLeft.BackgroundImage = null;
						panelToolBox.BackgroundImage = null;
						panelToolBox.BackColor = Color.Gray;
						lblToolBox.BackColor = Color.FromKnownColor(KnownColor.Control);
						lblMapLink.BackColor = Color.FromKnownColor(KnownColor.Control);
						lbLiveVideo.BackColor = Color.FromKnownColor(KnownColor.Control);
						panelVideoCmdBtn.BackColor = Color.FromKnownColor(KnownColor.Control);
						panelRight.BackgroundImage = null;
						panelVideoCmdBtn.BackgroundImage = null;
						panelCmdBtn.BackgroundImage = null;
						panelOVLogo.BackgroundImage = null;
						// A chained assignment that gives three panels the same None background
						// colour.
						panelCmdBtn.BackColor	= panelLeft.BackColor = panelRight.BackColor	= ConstVal.NONEBKCOLOR;
						changeForeColor(ConstVal.NONEFORECOLOR);

						break;
					case ZButton.ZButton.ThemeColor.Charcoal: 
						panelLeft.BackgroundImage = null;
						panelToolBox.BackgroundImage = null;
						lblToolBox.BackColor = lblMapLink.BackColor = lbLiveVideo.BackColor = ConstVal.CHARCOALBKCOLOR;
						
						panelVideoCmdBtn.BackColor = ConstVal.CHARCOALBKCOLOR;
						panelRight.BackgroundImage = null;
						panelVideoCmdBtn.BackgroundImage = null;
						panelCmdBtn.BackgroundImage = null;
						panelOVLogo.BackgroundImage = null;
						panelRight.BackColor  = panelToolBox.BackColor =	panelLeft.BackColor =panelCmdBtn.BackColor = panelVideoCmdBtn.BackColor = ConstVal.CHARCOALBKCOLOR;
						changeForeColor(ConstVal.CHARCOALFORECOLOR);

						break;
					case ZButton.ZButton.ThemeColor.BrushedMetal: 
						// BrushedMetal only assigns panel1's background image to the panels. Their
						// BackColor stays whatever the previous theme set, drawn beneath the
						// image.
						panelLeft.BackgroundImage = panelToolBox.BackgroundImage = panel1.BackgroundImage;
						lblToolBox.BackColor = lblMapLink.BackColor = lbLiveVideo.BackColor = Color.Transparent;
						panelVideoCmdBtn.BackColor = Color.FromKnownColor(KnownColor.Control);
						panelRight.BackgroundImage = panel1.BackgroundImage;
						panelVideoCmdBtn.BackgroundImage = panel1.BackgroundImage;
						panelCmdBtn.BackgroundImage = panel1.BackgroundImage;
						panelOVLogo.BackgroundImage = panel1.BackgroundImage;
						changeForeColor(ConstVal.BRUSHMETALFORECOLOR);
						break;
				}
				enumTheme = value;
			}
		}
		
		public bool IsPlayingVideo
		{
			set{bPlayingVideo = value;}
			get{return bPlayingVideo;}
		}

		/// <summary>
		/// The getter reads panelLeft.Width back into the field, so the value reflects any resizing
		/// done through the UI, not just the last value set.
		/// </summary>
		public int SplitterTreeVxPicX
		{
			set
			{
				miSplitterTreeVwPicX = value;
				panelLeft.Width = miSplitterTreeVwPicX;
			}
			get
			{
                miSplitterTreeVwPicX = panelLeft.Width;
                return miSplitterTreeVwPicX;
			}
		}

		/// <summary>
		/// Like SplitterTreeVxPicX, the getter resyncs the field from panelTreeView1.Height before
		/// returning it.
		/// </summary>
		public int SplitterTreeVwY
		{
			set
			{
				miSplitterTreeVwY = value;
				panelTreeView1.Height = miSplitterTreeVwY;
			}
			get
			{
                miSplitterTreeVwY = panelTreeView1.Height;
				return miSplitterTreeVwY;
			}
		}

		/// <summary>
		/// The setter does not size panelTreeView2 directly. It grows the toolbox by the difference
		/// between panelTreeView2's current height and the requested value. For example, with a
		/// tree view height of 200, a request of 150 and a toolbox height of 218, the toolbox
		/// becomes 268. The getter returns panelTreeView2.Height.
		/// </summary>
		public int SplitterTreeVwToolboxY
		{
			set
			{
				miSplitterTreeVwToolboxY = value;
				panelToolBox.Height = panelToolBox.Height + (panelTreeView2.Height - miSplitterTreeVwToolboxY);
			}
			get
			{
				miSplitterTreeVwToolboxY = panelTreeView2.Height;
				return miSplitterTreeVwToolboxY;
			}
		}

		public EImageLib CurrImageLib
		{
			get{return mImageLib;}
			set
			{
				mImageLib = value;
				// Builds the relative folder for the standard device images from the enum's name,
				// for example EImageLib value X gives "/images/X". The LoadDeviceImages call in
				// init uses this folder unless custom images are selected.
				strCurrDeviceImgLib = "/images/"+mImageLib;
			}
		}

		public bool CustomImage
		{
			get{return bCustomImage;}
			set{bCustomImage = value;}
		}

		/// <summary>
		/// A null or empty value skips all file work but is still stored. An existing file is
		/// streamed, and each element with a recognised name assigns its inner XML to the matching
		/// custom image path field. If a name repeats, the later value wins, and names not listed
		/// are ignored. A missing file is created as a template, and the path fields are left
		/// unchanged.
		/// </summary>
		public string CustomImageXmlPath
		{
			get{return strCustomImageXmlPath;}
			set
			{
				XmlTextReader inpXMLReader = null;
				XmlTextWriter xmlWriter	= null;

				try
				{

					if ((value != null) && (!value.Equals("")))
					{
						if (System.IO.File.Exists(value))
						{
							inpXMLReader = new XmlTextReader(value);
							// With no resolver, external resources referenced by the document,
							// such as a DTD, are not fetched while parsing.
							inpXMLReader.XmlResolver = null;
							while (inpXMLReader.Read()) 
							{
								// Skips whitespace, comments and processing instructions, so the
								// element check below sees the next content node.
								inpXMLReader.MoveToContent();
								if (inpXMLReader.NodeType == XmlNodeType.Element)
								{
									switch(inpXMLReader.Name)
									{
										case XmlNo_Cam:
											// ReadInnerXml returns the element's contents as
											// markup and moves the reader past its end tag.
											strCustNO_CAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlN_Cam:
											strCustN_CAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlNE_Cam:
											strCustNE_CAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlE_Cam:
											strCustE_CAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlSE_Cam:
											strCustSE_CAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlS_Cam:
											strCustS_CAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlSW_Cam:
											strCustSW_CAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlW_Cam:
											strCustW_CAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlNW_Cam:
											strCustNW_CAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlN_AlertCam:
											strCustN_ALERTCAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlNE_AlertCam:
											strCustNE_ALERTCAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlE_AlertCam:
											strCustE_ALERTCAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlSE_AlertCam:
											strCustSE_ALERTCAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlS_AlertCam:
											strCustS_ALERTCAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlSW_AlertCam:
											strCustSW_ALERTCAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlW_AlertCam:
											strCustW_ALERTCAMPath = inpXMLReader.ReadInnerXml();
										break;
										case XmlNW_AlertCam:
											strCustNW_ALERTCAMPath = inpXMLReader.ReadInnerXml();
										break;
										case Xml_PTZCam:
											strCustPTZCAMPath = inpXMLReader.ReadInnerXml();
										break;
										case Xml_AlertPTZCam:
											strCustALERTPTZCAMPath = inpXMLReader.ReadInnerXml();
										break;
									}
								}
							}
						}
						else
						{
							// The template is written in ASCII: a root element, an XmlCustom
							// element, and 19 empty elements, one for each name the reading branch
							// recognises. Nothing is read back, so the custom path fields keep
							// their previous values.
							xmlWriter = new XmlTextWriter(value, System.Text.Encoding.ASCII);
							xmlWriter.Formatting = System.Xml.Formatting.Indented;

							xmlWriter.WriteStartElement("root");
							xmlWriter.WriteStartElement(XmlCustom);
							xmlWriter.WriteElementString(XmlNo_Cam, "");
							xmlWriter.WriteElementString(XmlN_Cam, "");
							xmlWriter.WriteElementString(XmlNE_Cam, "");
							xmlWriter.WriteElementString(XmlE_Cam, "");
							xmlWriter.WriteElementString(XmlSE_Cam, "");
							xmlWriter.WriteElementString(XmlS_Cam, "");
							xmlWriter.WriteElementString(XmlSW_Cam, "");
							xmlWriter.WriteElementString(XmlW_Cam, "");
							xmlWriter.WriteElementString(XmlNW_Cam, "");
							xmlWriter.WriteElementString(Xml_PTZCam, "");
							xmlWriter.WriteElementString(XmlN_AlertCam, "");
							xmlWriter.WriteElementString(XmlNE_AlertCam, "");
							xmlWriter.WriteElementString(XmlE_AlertCam, "");
							xmlWriter.WriteElementString(XmlSE_AlertCam, "");
							xmlWriter.WriteElementString(XmlS_AlertCam, "");
							xmlWriter.WriteElementString(XmlSW_AlertCam, "");
							xmlWriter.WriteElementString(XmlW_AlertCam, "");
							xmlWriter.WriteElementString(XmlNW_AlertCam, "");
							xmlWriter.WriteElementString(Xml_AlertPTZCam, "");
							xmlWriter.WriteEndElement();
							xmlWriter.WriteEndElement();
						}
					}
				}
				catch(Exception loE)
				{
					showError("CustomImageXmlPath", loE);
				}
				finally
				{
                    // Both handles are closed whether or not parsing or writing failed, so the
                    // file is not left open.
                    if(inpXMLReader!=null)
                        inpXMLReader.Close();
                    if(xmlWriter!=null)
					    xmlWriter.Close();
				}

				// The path is stored after the file work, whatever its outcome, including for
				// null, empty or unreadable values.
				strCustomImageXmlPath = value;
			}
		}

		#endregion
		
		/// <summary>
		/// Applies one text colour to the detail panels, labels and checkboxes. Each theme branch
		/// calls it with its own ConstVal colour.
		/// </summary>
		private void changeForeColor(System.Drawing.Color pColFore)
		{
			panelFillDetails.ForeColor = pColFore; 
			panelRightDetails.ForeColor = pColFore; 
			lblDirection.ForeColor = pColFore; 
			chkShowSpot.ForeColor = pColFore; 
			chkCameraDesc.ForeColor = pColFore; 
			panelToolBox.ForeColor = pColFore; 
			labelSvrCamera.ForeColor = pColFore; 
			lblMapList.ForeColor = pColFore; 
		}

		#region Event subscriber methods of this class
		
		/// <summary>
		/// The Boolean returned by OnLoadCameraClicked is ignored, and loadDevices runs anyway.
		/// With a handler attached and standard images selected, LoadDeviceImages therefore runs
		/// twice on this path.
		/// </summary>
		private void btnLoadCamera_Click(object sender, System.EventArgs e)
		{
			OnLoadCameraClicked();
			loadDevices();
		}
		#endregion
		
		#region Methods
		/// <summary>
		/// Loads standard device images only. When custom images are selected, nothing is loaded
		/// here. A loading failure is shown as an error and swallowed, so callers continue.
		/// </summary>
		public void init()
		{
			try
			{
				if ( bCustomImage.Equals(false))
				{
					LoadDeviceImages();
				}
			}
			catch
			{
				showError("Device Image Not Found in the Specified Path");
			}
		}

		/// <summary>
		/// init handles its own exceptions, so the four map buttons are enabled even when image
		/// loading failed.
		/// </summary>
		public void loadDevices()
		{
			this.init();
			btnNewMap.Enabled = true;
			btnEditMap.Enabled = true;
			btnSaveMap.Enabled = true;
			btnLoadMap.Enabled = true ;
		}
		#endregion
	
	}
}
