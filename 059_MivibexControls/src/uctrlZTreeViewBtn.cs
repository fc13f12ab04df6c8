/*
 * Shows a tree of camera and folder nodes inside an auto-scrolling panel, paints each row itself
 * with a background image, recording-status and camera-type icons, and raises events when a
 * camera's context menu item is chosen or while a drag is under way. Callers fill the tree through
 * AddNode with a Hashtable of NodeInfo entries, each carrying its own ChildNodes, and GetNodeIndex
 * keeps siblings ordered by CamIndex. A running count of visible rows, kept by AddNode and the
 * expand and collapse handlers, sets the tree height in AdjustLayout. A right click records the
 * node that later context menu events report. A regex search over node text marks matches in red
 * and can start from a menu prompt, a button or Enter in the search box.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.IO;
using Microsoft.VisualBasic;
using System.Collections.Generic;
namespace Mivibex.Controls
{
	public class uctrlZTreeViewBtn : System.Windows.Forms.UserControl
	{
		private const int LEVEL1FOLDERIMAGE = 0;
		/// <summary>
		/// Indexes into NodeImageList that BeforeSelect and AfterSelect write to a camera node's
		/// ImageIndex, so the selected camera is painted with image 4 and the camera left behind
		/// goes back to image 1.
		/// </summary>
		private const int CAMERA_NORMALIMAGE = 1;
		private const int CAMERA_SELIMAGE = 4;
        #region Drag Drop Listing
        #region Declaration
        /// <summary>
        /// FileName of the Directory Container of all the Cursors
        /// </summary>
        private String strCURSOR_FILE;
        /// <summary>
        /// Cursor loaded from dragCursorFile and reused across GiveFeedback calls; it is reloaded
        /// only when CURSOR_FILE names a different path, and Dispose releases it.
        /// </summary>
        private System.Windows.Forms.Cursor dragCursor;
        private String dragCursorFile;
        #endregion Declaration

        #region Properties
        /// <summary>
        /// Path read on every GiveFeedback call; a blank, null or missing path makes the drag show
        /// the default cursor.
        /// </summary>
        [Editor(typeof(System.Windows.Forms.Design.FileNameEditor), typeof(System.Drawing.Design.UITypeEditor)), Description("Display the image while Dragging ")]
        public string CURSOR_FILE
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
        #endregion Properties
        #endregion Drag Drop Listing
        internal System.Windows.Forms.TreeView tvCameraList;
		internal System.Windows.Forms.ImageList NodeImageList;
		internal System.Windows.Forms.ContextMenuStrip VideoContextMenu;
		/// <summary>
		/// Used only by NodeBounds to measure tag text; Dispose releases it.
		/// </summary>
		private Font tagFont = new Font("Arial", 12f);
		internal System.Windows.Forms.ToolStripMenuItem monitorToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem playLast3MinutesToolStripMenuItem;
		internal System.Windows.Forms.ToolStripMenuItem playFromTimeToolStripMenuItem;
		/// <summary>
		/// Raised by FireEventContextMenuClick with the chosen request and the NodeInfo of the last
		/// right-clicked node.
		/// </summary>
		public event ContextMenuClickEventHandler ContextMenuClick;
		/// <summary>
		/// Extra pixels that AdjustLayout adds to the summed row heights.
		/// </summary>
		private int m_nVeriticalMargin = 2;
		/// <summary>
		/// Flat count of tree
		/// </summary>
		private int m_nVisibleNodeCount = 0;
		internal System.Windows.Forms.Panel VideoNavPanel;
		internal System.Windows.Forms.ImageList AlarmModeImageList;
        /// <summary>
        /// Backing delegate for the TreeView_GiveFeedback event; the add and remove accessors
        /// combine handlers into it.
        /// </summary>
        private TreeView_GiveFeedbackEventHandler mTreeViewGiveFeedback;
        internal System.Windows.Forms.ImageList RecordingStatusImageList;
		/// <summary>
		/// Node where user right cliked
		/// </summary>
		private TreeNode m_RightclickNode = null;
        internal ToolStripMenuItem advancedToolStripMenuItem;
        internal System.Windows.Forms.ImageList ImgListCamType;
        internal ToolStripMenuItem findNodeText;
        internal ToolStripMenuItem showSearchPanel;
        internal ToolStripMenuItem showTreeViewCheckboxes;
        internal ToolStripMenuItem hideTreeViewCheckboxes;
        internal ToolStripMenuItem checkAllNodes;
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Search highlight font and colour, both assigned in the Load handler; searches before
        /// Load apply a null font and an empty colour.
        /// </summary>
        private Font mSearchedTextFont;
        private Color mSearchedTextForeColor;
        public System.Windows.Forms.Panel searchTreeViewPanel;
        internal System.Windows.Forms.CheckBox chkBx_MatchCase;
        internal System.Windows.Forms.Label Label1;
        public System.Windows.Forms.Button btnSearch;
        public System.Windows.Forms.TextBox txtSearchTxt;
        private System.Windows.Forms.ToolStripMenuItem uncheckAllNodes;
        private System.Windows.Forms.ToolStripMenuItem playLast1HourToolStripMenuItem;
        /// <summary>
        /// Raised from tvCameraList_GiveFeedback after the cursor has been chosen, so subscribers
        /// receive arguments with UseDefaultCursors already false and may set the cursor again.
        /// </summary>
        [Description("Fires when Drag and Dropped in a camera Control."), Category("Custom")]
        public event TreeView_GiveFeedbackEventHandler TreeView_GiveFeedback
        {
            add
            {
                this.mTreeViewGiveFeedback = (TreeView_GiveFeedbackEventHandler)System.Delegate.Combine(this.mTreeViewGiveFeedback, value);
            }
            remove
            {
                this.mTreeViewGiveFeedback = (TreeView_GiveFeedbackEventHandler)System.Delegate.Remove(this.mTreeViewGiveFeedback, value);
            }
        }
        /// <summary>
        /// Calls every subscribed handler when there is at least one.
        /// </summary>
        protected virtual void OnTreeView_GiveFeedback(object sender, System.Windows.Forms.GiveFeedbackEventArgs e)
        {
            if (this.mTreeViewGiveFeedback != null)
                this.mTreeViewGiveFeedback(sender, e);
        }
		public uctrlZTreeViewBtn()
		{
			//This call is required by the Windows.Forms Designer.

            InitializeComponent();
			//Add any initialization after the InitializeComponent() call
            m_nVisibleNodeCount = this.tvCameraList.Nodes.Count;
		}
        
        #region Helper methods        
      
        private void uctrlZTreeViewBtn_Load(object sender, System.EventArgs e)
        {
            // The highlight font is slightly larger than the 8 point bold tree font, so matched
            // rows stand out.
            mSearchedTextFont = new Font("Arial", 12.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            mSearchedTextForeColor = Color.Red;
        }
        #endregion
        #region Properties
        /// <summary>
        /// Exposes the inner tree directly; nodes added through it bypass AddNode and so are not
        /// counted in the visible row total.
        /// </summary>
        public System.Windows.Forms.TreeView TVCameraView
        {
            get
            {
                return this.tvCameraList;
            }
        }
		/// <summary>
		/// DrawNode reads row backgrounds from this list by each node's ImageIndex; the setter does
		/// not assign the tree's own ImageList.
		/// </summary>
		public System.Windows.Forms.ImageList ZTreeViewImageList{
			get{
				return this.NodeImageList;
			}
			set{
				NodeImageList = value;
			}
		}
		/// <summary>
		/// DrawNode indexes this list with the integer value of NodeInfo.RecordingStatus.
		/// </summary>
		public System.Windows.Forms.ImageList ZTreeViewRecordingStatusImages{
			get{
				return this.RecordingStatusImageList;
			}
			set{
				this.RecordingStatusImageList = value;
			}
		}
		public System.Windows.Forms.ImageList ZTreeViewAlarmModeImages{
			get{
				return this.AlarmModeImageList;
			}
			set{
				this.AlarmModeImageList = value;
			}
		}
		#endregion Properties

		#region Add Remove Nodes
		/// <summary>
		/// Height is the visible rows times ItemHeight plus the margin; with 5 visible rows, the
		/// ItemHeight of 26 set in InitializeComponent and a margin of 2, the tree is set to 5 × 26
		/// + 2 = 132 pixels.
		/// </summary>
		private void AdjustLayout()
		{
			int nViewHeight = m_nVisibleNodeCount * this.tvCameraList.ItemHeight + m_nVeriticalMargin;
			this.tvCameraList.Height = nViewHeight;
			Point endPoint = new Point(
				VideoNavPanel.AutoScrollPosition.X,
				VideoNavPanel.AutoScrollPosition.Y);
		}

		/// <summary>
		/// Owner-draw handler: stretches the node's ImageIndex image across the full tree width as
		/// the row background, adds two 15 by 15 icons for camera nodes, then writes the text in
		/// white. Any exception is logged and not rethrown, so a bad image index leaves that row
		/// partly drawn instead of stopping the paint.
		/// </summary>
		private void tvCameraList_DrawNode(System.Object sender, System.Windows.Forms.DrawTreeNodeEventArgs e)
		{
			try{
			Image nodeImage = this.NodeImageList.Images[e.Node.ImageIndex];
			Rectangle iconRect = new Rectangle();
			// Every row's background starts 2 pixels left of the first root node, so all rows line
			// up regardless of depth; this needs at least one root node.
			iconRect.X = tvCameraList.Nodes[0].Bounds.Left - 2;
			iconRect.Y = e.Node.Bounds.Top;
			iconRect.Width = this.tvCameraList.Width;
			iconRect.Height = e.Node.Bounds.Height - 1;
			Rectangle glowRect = new Rectangle(0, 0, 247, 24);
			e.Graphics.DrawImage(nodeImage, iconRect);
			NodeInfo nodeinfo = e.Node.Tag as NodeInfo;

			if(nodeinfo != null && nodeinfo.IsCamera )
			{

				Image recordingImage = this.RecordingStatusImageList.Images[(int)nodeinfo.RecordingStatus];
				Rectangle rectRecordingStatus = new Rectangle();
				// With the background starting at X 17, the status icon goes to X 43 and the
				// camera-type icon to X 62, both 5 pixels below the row top.
				rectRecordingStatus.X = iconRect.X + 26;
				rectRecordingStatus.Y = iconRect.Y + 5;
				rectRecordingStatus.Width = 15;
				rectRecordingStatus.Height = 15;
				e.Graphics.DrawImage(recordingImage, rectRecordingStatus);
				Image camtypeImage = this.ImgListCamType.Images[(int)nodeinfo.CamType];
				rectRecordingStatus.X = iconRect.X + 45;
				e.Graphics.DrawImage(camtypeImage, rectRecordingStatus);
			}
			// A font set on the node, such as the search highlight, takes precedence over the tree
			// font.
			Font nodeFont = e.Node.NodeFont; 
			if(nodeFont == null)
				nodeFont = ((TreeView)sender).Font; 

			Rectangle r = e.Bounds;
			r.Width = iconRect.Width;
			// Text starts 40 pixels right of the row's own bounds, clearing the icons, and is
			// shrunk 5 pixels at top and bottom.
			r.X = r.X +40;
			e.Graphics.DrawString(e.Node.Text, nodeFont, Brushes.White, 
				Rectangle.Inflate(r, 0, -5));
			} catch(Exception ex){
				logError("Draw Node",ex);
			}
		}

		/// <summary>
		/// Widens a node's bounds by the measured width of its tag text plus 6. Offsetting by half
		/// and then inflating by half on each side leaves the left edge in place and moves the
		/// right edge: a width of 41 gives 41 / 2 = 20, so the right edge grows by 40.
		/// </summary>
		private Rectangle NodeBounds(TreeNode node)
		{
			// Set the return value to the normal node bounds.
			Rectangle bounds = node.Bounds;
			if(node.Tag != null)
			{

				// Retrieve a Graphics object from the TreeView handle
				// and use it to calculate the display width of the tag.
				Graphics g = tvCameraList.CreateGraphics();
				int tagWidth = (int)g.MeasureString(
					node.Tag.ToString(), tagFont).Width + 6;

				// Adjust the node bounds using the calculated value.
				bounds.Offset(tagWidth / 2, 0);
				bounds = Rectangle.Inflate(bounds, tagWidth / 2, 0);
				g.Dispose();
			}

			return bounds;
		}

		/// <summary>
		/// A left click anywhere on the row toggles expansion, since the plus and minus signs are
		/// hidden; a right click stores the hit node for the context menu.
		/// </summary>
		private void tvCameraList_NodeMouseClick(System.Object sender, System.Windows.Forms.TreeNodeMouseClickEventArgs e)
		{

			if(e.Button == MouseButtons.Left)
			{
				if(e.Node.IsExpanded==true)
				{
					e.Node.Collapse();
					
				}
				else
				{
					e.Node.Expand();
					
				}
				// Expand and Collapse raise BeforeExpand and BeforeCollapse, which update the
				// visible count before AdjustLayout reads it.
				AdjustLayout();
				e.Node.EnsureVisible();
			}
			else if(e.Button == MouseButtons.Right)
			{
				// HitTest may find no node under the pointer, in which case hit.Node is null and
				// later menu events carry no NodeInfo.
				TreeViewHitTestInfo hit = tvCameraList.HitTest(e.Location);
				if(hit != null)
				{
					m_RightclickNode = hit.Node;
				}
				else
					m_RightclickNode = null;

			}
		}

		/// <summary>
		/// Give the Expanded Count of the media folder.
		/// We should pass old collection before adding new folder
		/// and new collection after removing the folder that we
		/// want to get count for.
		/// </summary>
		/// <param name="node"></param>
		/// <returns></returns>
		private int GetExpandedNodeCount(TreeNode node)
		{
			int nCount = 0;
			if(node.IsExpanded)
			{
				nCount += node.Nodes.Count;
				foreach(TreeNode collection in node.Nodes)   
					nCount += GetExpandedNodeCount(collection);

			}
			return nCount;
		}

		private void tvCameraList_NodeMouseHover(System.Object sender, System.Windows.Forms.TreeNodeMouseHoverEventArgs e)
		{
		}

		private void shareContextMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
	}
		/// <summary>
		/// This function adds new navigation nodes to tree
		/// </summary>
		/// <param name="nodeParent">parent node to which nodes to be attached</param>
		/// <param name="hashCameraList">collection of child nodes to be added</param>
		public void AddNode(TreeNode nodeParent, Hashtable hashCameraList)
		{
			try{
			int nIndex = 0;
			foreach(string strCamName in hashCameraList.Keys){
				NodeInfo nodeInfo = (NodeInfo)hashCameraList[strCamName];
				TreeNode newNode = new TreeNode(nodeInfo.Name);
				newNode.ImageIndex = nodeInfo.ImageIndex;
				newNode.Tag = nodeInfo;

				if(nodeInfo.IsCamera == true){
					newNode.ContextMenuStrip = VideoContextMenu;
				}

				if(nodeParent == null)
				{
					nIndex = GetNodeIndex(this.tvCameraList.Nodes, nodeInfo.CamIndex);
					this.tvCameraList.Nodes.Insert(nIndex, newNode);
					// Only root insertions add to the visible count, since a new child sits under
					// a collapsed node.
					m_nVisibleNodeCount ++;
				}
				else
				{
					//Get the node at which new node as to be added
					nIndex = GetNodeIndex(nodeParent.Nodes, nodeInfo.CamIndex);
					nodeParent.Nodes.Insert(nIndex, newNode);
				}
				AddNode(newNode, nodeInfo.ChildNodes);
			}
			AdjustLayout();
			} catch(Exception er){
				logError("Add Node",er);
			}
	}
		
		/// <summary>
		/// Remove the server name form the tree
		/// </summary>
		/// <param name="strServerName"></param>
		public void RemoveNode(string strServerName)
		{
			TreeNode tnFound = null;
			foreach(TreeNode tn in tvCameraList.Nodes)
			{
				if(tn.Text == strServerName)
				{
					tnFound = tn;
					break;
				}
			}
			if(tnFound != null)
			{
				tvCameraList.Nodes.Remove(tnFound);

			}
			
		}
		/// <summary>
		/// Does nothing without subscribers; RequestedVideo stays unset when no node was
		/// right-clicked and is null when the node's tag is not a NodeInfo.
		/// </summary>
		private void FireEventContextMenuClick(VideoRequest e)
		{
			if(ContextMenuClick != null)
			{
				VideoControlEventArgs args = new VideoControlEventArgs();
				args.VideoRequestType = e;
				if(m_RightclickNode != null)
				{
					args.RequestedVideo = m_RightclickNode.Tag as NodeInfo;
				}
				ContextMenuClick(this, args);

			}
		}
		#endregion
		#region Event Handlers
		private void monitorToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			FireEventContextMenuClick(VideoRequest.Monitor);
		}
		
		private void playLast3MinutesToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			FireEventContextMenuClick(VideoRequest.PlayLast3Minutes);
		}

		private void playFromTimeToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			FireEventContextMenuClick(VideoRequest.PlayFromTime);
		}
		private void VideoNavScrollBar_Scroll(System.Object sender, System.EventArgs e)
		{
			System.Windows.Forms.Application.DoEvents();
		}
        #endregion Event Handlers
    #region TreeView Drag and Drop
		

		/// <summary>
		/// Only camera nodes start a drag: the node is selected first so the row shows its selected
		/// image, then its NodeInfo becomes the drag data with a Move effect. GiveFeedback fires
		/// repeatedly while the drag runs.
		/// </summary>
		private void tvCameraList_ItemDrag(System.Object sender, System.Windows.Forms.ItemDragEventArgs e)
		{
			TreeNode node = e.Item as TreeNode;
			if(node != null)
			{
				if(node.Tag != null)
				{
					NodeInfo nodeInfo = node.Tag as NodeInfo;
						if(nodeInfo.IsCamera == true){
							tvCameraList.SelectedNode = node;
							this.DoDragDrop(nodeInfo, DragDropEffects.Move);
						}
				}
			}
		}

		private void DragEnter(object sender, DragEventArgs e)
		{    
			e.Effect = DragDropEffects.Move;
		}

		private void tvCameraList_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
		}

		private void tvCameraList_BeforeExpand(System.Object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			// Before expansion the node's direct children become newly visible rows.
			m_nVisibleNodeCount += e.Node.Nodes.Count;
		}

		private void tvCameraList_BeforeCollapse(System.Object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			// Runs before the collapse so GetExpandedNodeCount still sees the node as expanded and
			// returns the rows about to disappear; after the collapse it would return zero.
			m_nVisibleNodeCount -= GetExpandedNodeCount(e.Node);
		}
		
		/// <summary>
		/// Returns the position of the first node whose CamIndex is greater than the new one, so
		/// equal indexes go after existing ones. Existing indexes 1, 3, 5 with a new 3 give
		/// position 2, before the 5; an empty collection gives 0 and no larger index appends at
		/// Count. Every node in the collection must carry a NodeInfo tag, or the cast throws.
		/// </summary>
		public int GetNodeIndex(System.Windows.Forms.TreeNodeCollection nodes, int nNewIndex){
			if(nodes.Count == 0)
				return 0;
			foreach(TreeNode tmpNode in nodes){
				int cur = ((NodeInfo)tmpNode.Tag).CamIndex;
				if( cur > nNewIndex)
					return tmpNode.Index;
			}
			return nodes.Count;
		}
	#endregion
		#region Select video in tree acc to events
		public void showCameraSelection(string strZerverIP, int CameraIndex){
			// The found or not-found result is discarded here.
			showCameraSelection(tvCameraList.Nodes, strZerverIP, CameraIndex);
		}
		/// <summary>
		/// Walks the tree depth first and selects the first camera node whose IPAddress and
		/// CamIndex both equal the arguments. Selecting raises BeforeSelect and AfterSelect, which
		/// swap the camera images.
		/// </summary>
		public bool showCameraSelection(System.Windows.Forms.TreeNodeCollection tnodes, string strZerverIP, int CameraIndex){
			foreach(TreeNode tNode in tnodes){
				NodeInfo tag = null;
				tag = (NodeInfo)tNode.Tag;
				if(!(tag == null || tag.IsCamera == false)){
					if(tag.IPAddress == strZerverIP && tag.CamIndex == CameraIndex){
						tvCameraList.SelectedNode = tNode;
						return true;}
				}
				if(tNode.Nodes != null)
					showCameraSelection(tNode.Nodes, strZerverIP, CameraIndex);
			}
			return false;
		}

		/// <summary>
		/// SelectedNode still holds the previous node at this point, so a camera being left gets
		/// its normal image back.
		/// </summary>
		private void tvCameraList_BeforeSelect(object sender, TreeViewCancelEventArgs e)
		{
			TreeNode tNode = tvCameraList.SelectedNode;
			NodeInfo tag = null;
			if(tNode != null)
				tag = (NodeInfo)tNode.Tag;
			if(!(tag == null || tag.IsCamera == false)){
				tNode.ImageIndex = CAMERA_NORMALIMAGE;
			}
		}
		/// <summary>
		/// SelectedNode now holds the new node; a camera node gets the selected image. Folder nodes
		/// are left alone in both handlers.
		/// </summary>
		private void tvCameraList_AfterSelect(object sender, TreeViewEventArgs e)
		{
			TreeNode tNode = tvCameraList.SelectedNode;
			NodeInfo tag = null;
			if(tNode != null)
				tag = (NodeInfo)tNode.Tag;
			if(!(tag == null || tag.IsCamera == false)){
				tNode.ImageIndex = CAMERA_SELIMAGE;
			}
		}
		#endregion

#region Helpers
			/// <summary>
			/// Shows the function name run straight into the exception source, then the message and
			/// stack trace, in a warning box.
			/// </summary>
			public static void showError(string pstrFunName, Exception ex){
			MessageBox.Show(pstrFunName + ex.Source + "\n" + 
				ex.Message + "\n" + ex.StackTrace, "uctrlZTreeeView",
				MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}
		/// <summary>
		/// Writes the exception to the debug output and appends it, timestamped and followed by a
		/// separator line, to a log file in a logs folder under the application start directory.
		/// Any failure while logging is swallowed, so callers such as DrawNode and AddNode never
		/// get an exception back from it.
		/// </summary>
		public static void logError(string pstrFunction, Exception ex){
			
			System.IO.StreamWriter sw = null;
			try{
                System.Diagnostics.Debug.WriteLine(ex.ToString());
				if(System.IO.Directory.Exists(System.Windows.Forms.Application.StartupPath + "/logs").Equals(false))
				{
					System.IO.Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath + "/logs");
				}
				FileInfo f = new FileInfo(System.Windows.Forms.Application.StartupPath + "/logs/uctrlZTreeeViewlog.log");

				// The size check happens before writing, so the log can pass 2,000,000 bytes by
				// one entry; a larger file is copied over the single older log and then deleted,
				// keeping at most one older file.
				if(f.Exists.Equals(true))
					if(f.Length > 2000000)//2MB
					{
						System.IO.File.Copy(f.FullName, System.Windows.Forms.Application.StartupPath + "/logs/uctrlZTreeeViewlog_old.log",true);
						System.IO.File.Delete(f.FullName);//Delete Logs
					}


				string strMessage = pstrFunction + ": " + ex.ToString();
				sw = new System.IO.StreamWriter(f.FullName,true);
				sw.WriteLine(System.DateTime.Now + "-" + strMessage);
				sw.WriteLine("*****");
				sw.Close();
			}
			catch{
				if(sw!=null)
					sw.Close();
			}
            
		}
        #endregion Helpers
        #region Handlers
        #region GiveFeedback
        /// <summary>
        /// Turns off default drag cursors and shows the cursor from CURSOR_FILE, loading it only
        /// when the path has changed and disposing the previous one. A missing file or a load error
        /// falls back to the default cursor. Subscribers are called afterwards in every case.
        /// </summary>
        private void tvCameraList_GiveFeedback(object sender, GiveFeedbackEventArgs e)
        {
            try
            {
                e.UseDefaultCursors = false;
                if (strCURSOR_FILE != "" && System.IO.File.Exists(strCURSOR_FILE))
                {
                    if (dragCursorFile != strCURSOR_FILE)
                    {
                        if (dragCursor != null)
                            dragCursor.Dispose();
                        dragCursor = new System.Windows.Forms.Cursor(strCURSOR_FILE);
                        dragCursorFile = strCURSOR_FILE;
                    }
                    System.Windows.Forms.Cursor.Current = dragCursor;
                }
                else
                {
                    Cursor.Current = Cursors.Default;
                }
            }
            catch (Exception)
            {
                Cursor.Current = Cursors.Default;
            }
            OnTreeView_GiveFeedback(sender, e);
        }
        #endregion GiveFeedback
        #endregion Handlers


        #region Search treeview
        /// <summary>
        /// Steps run in order: compile the pattern, clear earlier highlights unless bPreserveOld is
        /// true, reject empty text, collect every matching node in the whole tree, then highlight
        /// them. bShowMsgBox controls all three message boxes.
        /// </summary>
        public void searchTreeView(String txtStr, bool matchCase, bool bShowMsgBox, bool bPreserveOld)
        {
            List<System.Windows.Forms.TreeNode> lMatchedNodes = new List<System.Windows.Forms.TreeNode>();
            Regex regEx = null;
            

            // The search text is compiled as a regular expression, so characters such as '(' or
            // '*' keep their regex meaning. A pattern that does not compile ends the search here,
            // before any highlighting is reset, with a message when bShowMsgBox is true.
            try
            {
                if (matchCase == true)
                    regEx = new Regex(txtStr);
                else
                    regEx = new Regex(txtStr, RegexOptions.IgnoreCase);
            }
            catch (ArgumentException ex)
            {
                if (bShowMsgBox.Equals(true))
                {
                    System.Windows.Forms.MessageBox.Show(ex.Message, "Search text", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
                return;
            }

            if (bPreserveOld.Equals(false))
            {
                setAllNodesToDefaultFont(tvCameraList.Nodes);
            }

            // An empty string compiles, so it reaches this point after the reset; an empty search
            // therefore still clears earlier highlights when bPreserveOld is false.
            if (txtStr.Length == 0)
            {
                if (bShowMsgBox.Equals(true))
                {
                    System.Windows.Forms.MessageBox.Show("Search text cannot be empty!", "Empty text", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
                return;
            }
            if(tvCameraList != null && tvCameraList.Nodes.Count > 0)
            {
                foreach (TreeNode tn in tvCameraList.Nodes)
                {
                    
                    getMatchingNodes(lMatchedNodes, tn, regEx);
                }
       
                if (lMatchedNodes.Count > 0)
                {
                    changeNodeAppearance(lMatchedNodes);
                }
                else
                {
                    if (bShowMsgBox.Equals(true))
                    {
                        System.Windows.Forms.MessageBox.Show("No matches found", "Search finished!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    }
                }
            }
            
        }

        /// <summary>
        /// Visits children before their parent, so matches are listed bottom-up; collapsed branches
        /// are searched too.
        /// </summary>
        private void getMatchingNodes(List<System.Windows.Forms.TreeNode> lMatchedNodes, 
                                        System.Windows.Forms.TreeNode tn, Regex regEx)
        {
            if (tn != null)
            {
                if(tn.Nodes.Count > 0)
                {
                    foreach (TreeNode tnChild in tn.Nodes)
                    {
                        getMatchingNodes(lMatchedNodes, tnChild, regEx);
                    }
                }
                if (matchNodeName(tn, regEx).Equals(true))
                {
                    lMatchedNodes.Add(tn);
                }
            }
        }

        private bool matchNodeName(System.Windows.Forms.TreeNode tn, Regex regEx)
        {
            // The pattern may match anywhere in the text unless anchored; "cam" with case ignored
            // matches "Front Camera".
            Match match1 = regEx.Match(tn.Text);
            return match1.Success;
        }


        /// <summary>
        /// EnsureVisible expands collapsed ancestors, which raises BeforeExpand and so updates the
        /// visible row count.
        /// </summary>
        public void changeNodeAppearance(List<System.Windows.Forms.TreeNode> lTreeNodes)
        {
            foreach (TreeNode tn in lTreeNodes)
            {
                tn.NodeFont = mSearchedTextFont;
                tn.ForeColor = mSearchedTextForeColor;
                tn.EnsureVisible();
            }
        }

        /// <summary>
        /// Recursively gives every node the tree's own font and colour, undoing search highlights.
        /// </summary>
        public void setAllNodesToDefaultFont(System.Windows.Forms.TreeNodeCollection tnColl)
        {
            if (tnColl != null)
            {
                foreach (TreeNode tnt in tnColl)
                {
                    tnt.NodeFont = tvCameraList.Font;
                    tnt.ForeColor = tvCameraList.ForeColor;
                    setAllNodesToDefaultFont(tnt.Nodes);
                }
            }
        }
        #endregion Search treeview


        private void setAllTreeNodesChecked(bool bIsChecked)
        {
            if (tvCameraList.Nodes.Count > 0)
                tvCameraList.TopNode.Checked = bIsChecked;
        }

        /// <summary>
        /// Switches between the owner-drawn look and the standard look; any other draw mode is left
        /// unchanged. In Normal mode DrawNode is not raised, so the standard drawing and lines
        /// appear.
        /// </summary>
        public void changeTreeViewAppearance()
        {
            if (tvCameraList.DrawMode == System.Windows.Forms.TreeViewDrawMode.OwnerDrawText)
                setNormalTreeViewAppearance();
            else if (tvCameraList.DrawMode == System.Windows.Forms.TreeViewDrawMode.Normal)
                setCustomTreeViewAppearance();
        }

        public void setNormalTreeViewAppearance()
        {
            // An empty BackColor makes the tree fall back to its default background.
            tvCameraList.BackColor = System.Drawing.Color.Empty;
            tvCameraList.DrawMode = System.Windows.Forms.TreeViewDrawMode.Normal;
            tvCameraList.ShowLines = true;
            tvCameraList.ShowPlusMinus = true;
            tvCameraList.ShowRootLines = true;

        }
        public void setCustomTreeViewAppearance()
        {
            tvCameraList.BackColor = System.Drawing.SystemColors.Control;
            tvCameraList.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText;
            tvCameraList.ShowLines = false;
            tvCameraList.ShowPlusMinus = false;
            tvCameraList.ShowRootLines = false;
        }


        /// <summary>
        /// A hidden panel is undocked and sent back so the tree fills the space; a shown panel
        /// docks to the bottom in front. The menu tick follows. Changing Visible raises
        /// VisibleChanged, which calls back here once with the same value; setting Visible to the
        /// value it already has raises no further event, so the calls stop.
        /// </summary>
        private void setPanelVisibility(bool isVisible)
        {
            searchTreeViewPanel.Visible = isVisible;
            if (isVisible == false)
            {
                searchTreeViewPanel.Dock = System.Windows.Forms.DockStyle.None;
                searchTreeViewPanel.SendToBack();
                this.showSearchPanel.Checked = false;
            }
            else
            {
                searchTreeViewPanel.Dock = DockStyle.Bottom;
                searchTreeViewPanel.BringToFront();
                this.showSearchPanel.Checked = true;
            }            
        }


        
        #region ContextMenuStrip songs
        private void findNodeText_Click(object sender, EventArgs e)
        {
            string txtForFindingNode = "";
            // The input box returns an empty string on Cancel, which skips the search; the box's
            // top-left corner is placed at the screen centre.
            txtForFindingNode = Interaction.InputBox("Find what: ", "Find", "", Screen.PrimaryScreen.Bounds.Width / 2, Screen.PrimaryScreen.Bounds.Height / 2);
            if (txtForFindingNode.Length > 0)
            {
                // Menu searches ignore case, show messages and replace earlier highlights.
                searchTreeView(txtForFindingNode, false, true, false);
            }
        }        

        private void showTreeViewCheckboxes_Click(object sender, EventArgs e)
        {
            tvCameraList.CheckBoxes = true;
            // The check and uncheck items are shown only while checkboxes are on.
            checkAllNodes.Visible = true; uncheckAllNodes.Visible = true;
        }

        private void hideTreeViewCheckboxes_Click(object sender, EventArgs e)
        {
            tvCameraList.CheckBoxes = false;
            checkAllNodes.Visible = false; uncheckAllNodes.Visible = false;
        }

        private void checkAllNodes_Click(object sender, EventArgs e)
        {
            setAllTreeNodesChecked(true);
        }
        
        private void uncheckAllNodes_Click(object sender, EventArgs e) 
        {
            setAllTreeNodesChecked(false);
        }
        
        private void showSearchPanel_Click(object sender, EventArgs e)
        {
            // The item does not toggle itself when clicked, so the tick is flipped here and then
            // applied.
            showSearchPanel.Checked = !showSearchPanel.Checked;
            setPanelVisibility(showSearchPanel.Checked);
        }
        #endregion ContextMenuStrip songs

        #region controls songs

        private void btnSearch_Click(object sender, EventArgs e)
        {
            searchTreeView(txtSearchTxt.Text, chkBx_MatchCase.Checked, true, false);
        }
        
        /// <summary>
        /// The dock, z-order and menu tick follow the panel's visibility whenever it changes while
        /// its parent is shown.
        /// </summary>
        private void searchTreeViewPanel_VisibleChanged(object sender, EventArgs e)
        {
            // Visible reads false while the parent is hidden, so without this check hiding the
            // parent would undock the panel even though it is meant to be shown.
            if (searchTreeViewPanel.Parent != null && !searchTreeViewPanel.Parent.Visible)
                return;
            setPanelVisibility(searchTreeViewPanel.Visible);
        }
        
        private void txtSearchTxt_KeyPress(object sender, KeyPressEventArgs e)
        {
            char pressed = e.KeyChar;
            // Enter arrives as a carriage return and runs the same search as the button.
            if (pressed == '\r')
                searchTreeView(txtSearchTxt.Text, chkBx_MatchCase.Checked, true, false);
        }
        #endregion controls songs

        private void playLast1HourToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FireEventContextMenuClick(VideoRequest.PlayLast1Hour);
        }

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
				tagFont.Dispose();
			}
			// The drag cursor is created outside the designer container, so it is released
			// separately.
			if (disposing && dragCursor != null)
				dragCursor.Dispose();
			base.Dispose(disposing);
		}

        /// <summary>
        /// Builds and wires the child controls: the tree starts owner-drawn with 26-pixel rows,
        /// which AdjustLayout relies on; the search panel starts hidden; and the Advanced submenu
        /// and the last-hour item start hidden, so the context menu shows three items.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(uctrlZTreeViewBtn));
            this.tvCameraList = new System.Windows.Forms.TreeView();
            this.NodeImageList = new System.Windows.Forms.ImageList(this.components);
            this.VideoContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.monitorToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.playLast3MinutesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.playFromTimeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.playLast1HourToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.advancedToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.findNodeText = new System.Windows.Forms.ToolStripMenuItem();
            this.showSearchPanel = new System.Windows.Forms.ToolStripMenuItem();
            this.showTreeViewCheckboxes = new System.Windows.Forms.ToolStripMenuItem();
            this.hideTreeViewCheckboxes = new System.Windows.Forms.ToolStripMenuItem();
            this.checkAllNodes = new System.Windows.Forms.ToolStripMenuItem();
            this.uncheckAllNodes = new System.Windows.Forms.ToolStripMenuItem();
            this.VideoNavPanel = new System.Windows.Forms.Panel();
            this.searchTreeViewPanel = new System.Windows.Forms.Panel();
            this.chkBx_MatchCase = new System.Windows.Forms.CheckBox();
            this.Label1 = new System.Windows.Forms.Label();
            this.txtSearchTxt = new System.Windows.Forms.TextBox();
            this.btnSearch = new System.Windows.Forms.Button();
            this.AlarmModeImageList = new System.Windows.Forms.ImageList(this.components);
            this.RecordingStatusImageList = new System.Windows.Forms.ImageList(this.components);
            this.ImgListCamType = new System.Windows.Forms.ImageList(this.components);
            this.VideoContextMenu.SuspendLayout();
            this.VideoNavPanel.SuspendLayout();
            this.searchTreeViewPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // tvCameraList
            // 
            this.tvCameraList.BackColor = System.Drawing.Color.White;
            this.tvCameraList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvCameraList.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText;
            this.tvCameraList.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Bold);
            this.tvCameraList.FullRowSelect = true;
            this.tvCameraList.ItemHeight = 26;
            this.tvCameraList.Location = new System.Drawing.Point(0, 0);
            this.tvCameraList.Name = "tvCameraList";
            this.tvCameraList.ShowLines = false;
            this.tvCameraList.ShowPlusMinus = false;
            this.tvCameraList.ShowRootLines = false;
            this.tvCameraList.Size = new System.Drawing.Size(262, 251);
            this.tvCameraList.TabIndex = 1;
            this.tvCameraList.GiveFeedback += new System.Windows.Forms.GiveFeedbackEventHandler(this.tvCameraList_GiveFeedback);
            this.tvCameraList.DrawNode += new System.Windows.Forms.DrawTreeNodeEventHandler(this.tvCameraList_DrawNode);
            this.tvCameraList.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvCameraList_BeforeExpand);
            this.tvCameraList.NodeMouseHover += new System.Windows.Forms.TreeNodeMouseHoverEventHandler(this.tvCameraList_NodeMouseHover);
            this.tvCameraList.BeforeCollapse += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvCameraList_BeforeCollapse);
            this.tvCameraList.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvCameraList_AfterSelect);
            this.tvCameraList.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.tvCameraList_NodeMouseClick);
            this.tvCameraList.BeforeSelect += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvCameraList_BeforeSelect);
            this.tvCameraList.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.tvCameraList_ItemDrag);
            // 
            // NodeImageList
            // 
            this.NodeImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("NodeImageList.ImageStream")));
            this.NodeImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.NodeImageList.Images.SetKeyName(0, "Level1_folder_dark.PNG");
            this.NodeImageList.Images.SetKeyName(1, "Btn_camera.JPG");
            this.NodeImageList.Images.SetKeyName(2, "Level2_FolderImage.JPG");
            this.NodeImageList.Images.SetKeyName(3, "Level3_FolderImage.JPG");
            this.NodeImageList.Images.SetKeyName(4, "Camera_image_selected.PNG");
            this.NodeImageList.Images.SetKeyName(5, "trident_controller3_on_11.png");
            this.NodeImageList.Images.SetKeyName(6, "gradient-black.jpg");
            // 
            // VideoContextMenu
            // 
            this.VideoContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.monitorToolStripMenuItem,
            this.playLast3MinutesToolStripMenuItem,
            this.playFromTimeToolStripMenuItem,
            this.playLast1HourToolStripMenuItem,
            this.advancedToolStripMenuItem});
            this.VideoContextMenu.Name = "serverContextMenu";
            this.VideoContextMenu.Size = new System.Drawing.Size(175, 114);
            // 
            // monitorToolStripMenuItem
            // 
            this.monitorToolStripMenuItem.Name = "monitorToolStripMenuItem";
            this.monitorToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.monitorToolStripMenuItem.Text = "Monitor";
            this.monitorToolStripMenuItem.Click += new System.EventHandler(this.monitorToolStripMenuItem_Click);
            // 
            // playLast3MinutesToolStripMenuItem
            // 
            this.playLast3MinutesToolStripMenuItem.Name = "playLast3MinutesToolStripMenuItem";
            this.playLast3MinutesToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.playLast3MinutesToolStripMenuItem.Text = "Play last 3 minutes";
            this.playLast3MinutesToolStripMenuItem.Click += new System.EventHandler(this.playLast3MinutesToolStripMenuItem_Click);
            // 
            // playFromTimeToolStripMenuItem
            // 
            this.playFromTimeToolStripMenuItem.Name = "playFromTimeToolStripMenuItem";
            this.playFromTimeToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.playFromTimeToolStripMenuItem.Text = "Play from time";
            this.playFromTimeToolStripMenuItem.Click += new System.EventHandler(this.playFromTimeToolStripMenuItem_Click);
            // 
            // playLast1HourToolStripMenuItem
            // 
            this.playLast1HourToolStripMenuItem.Name = "playLast1HourToolStripMenuItem";
            this.playLast1HourToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.playLast1HourToolStripMenuItem.Text = "Play last 1 hour";
            this.playLast1HourToolStripMenuItem.Visible = false;
            this.playLast1HourToolStripMenuItem.Click += new System.EventHandler(this.playLast1HourToolStripMenuItem_Click);
            // 
            // advancedToolStripMenuItem
            // 
            this.advancedToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.findNodeText,
            this.showSearchPanel,
            this.showTreeViewCheckboxes,
            this.hideTreeViewCheckboxes,
            this.checkAllNodes,
            this.uncheckAllNodes});
            this.advancedToolStripMenuItem.Enabled = false;
            this.advancedToolStripMenuItem.Name = "advancedToolStripMenuItem";
            this.advancedToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.advancedToolStripMenuItem.Text = "Advanced";
            this.advancedToolStripMenuItem.Visible = false;
            // 
            // findNodeText
            // 
            this.findNodeText.Enabled = false;
            this.findNodeText.ForeColor = System.Drawing.SystemColors.ControlDark;
            this.findNodeText.Name = "findNodeText";
            this.findNodeText.Size = new System.Drawing.Size(176, 22);
            this.findNodeText.Text = "Find";
            this.findNodeText.Click += new System.EventHandler(this.findNodeText_Click);
            // 
            // showSearchPanel
            // 
            this.showSearchPanel.Enabled = false;
            this.showSearchPanel.ForeColor = System.Drawing.SystemColors.ControlDark;
            this.showSearchPanel.Name = "showSearchPanel";
            this.showSearchPanel.Size = new System.Drawing.Size(176, 22);
            this.showSearchPanel.Text = "Show Search Panel";
            this.showSearchPanel.Click += new System.EventHandler(this.showSearchPanel_Click);
            // 
            // showTreeViewCheckboxes
            // 
            this.showTreeViewCheckboxes.Enabled = false;
            this.showTreeViewCheckboxes.ForeColor = System.Drawing.SystemColors.ControlDark;
            this.showTreeViewCheckboxes.Name = "showTreeViewCheckboxes";
            this.showTreeViewCheckboxes.Size = new System.Drawing.Size(176, 22);
            this.showTreeViewCheckboxes.Text = "Show Checkboxes";
            this.showTreeViewCheckboxes.Click += new System.EventHandler(this.showTreeViewCheckboxes_Click);
            // 
            // hideTreeViewCheckboxes
            // 
            this.hideTreeViewCheckboxes.Enabled = false;
            this.hideTreeViewCheckboxes.ForeColor = System.Drawing.SystemColors.ControlDark;
            this.hideTreeViewCheckboxes.Name = "hideTreeViewCheckboxes";
            this.hideTreeViewCheckboxes.Size = new System.Drawing.Size(176, 22);
            this.hideTreeViewCheckboxes.Text = "Hide Checkboxes";
            this.hideTreeViewCheckboxes.Click += new System.EventHandler(this.hideTreeViewCheckboxes_Click);
            // 
            // checkAllNodes
            // 
            this.checkAllNodes.Enabled = false;
            this.checkAllNodes.ForeColor = System.Drawing.SystemColors.ControlDark;
            this.checkAllNodes.Name = "checkAllNodes";
            this.checkAllNodes.Size = new System.Drawing.Size(176, 22);
            this.checkAllNodes.Text = "Check All";
            this.checkAllNodes.Click += new System.EventHandler(this.checkAllNodes_Click);
            // 
            // uncheckAllNodes
            // 
            this.uncheckAllNodes.Enabled = false;
            this.uncheckAllNodes.Name = "uncheckAllNodes";
            this.uncheckAllNodes.Size = new System.Drawing.Size(176, 22);
            this.uncheckAllNodes.Text = "Uncheck All";
            this.uncheckAllNodes.Click += new System.EventHandler(this.uncheckAllNodes_Click);
            // 
            // VideoNavPanel
            // 
            this.VideoNavPanel.AutoScroll = true;
            this.VideoNavPanel.BackColor = System.Drawing.SystemColors.Control;
            this.VideoNavPanel.Controls.Add(this.searchTreeViewPanel);
            this.VideoNavPanel.Controls.Add(this.tvCameraList);
            this.VideoNavPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.VideoNavPanel.Location = new System.Drawing.Point(0, 0);
            this.VideoNavPanel.Name = "VideoNavPanel";
            this.VideoNavPanel.Size = new System.Drawing.Size(262, 251);
            this.VideoNavPanel.TabIndex = 3;
            // 
            // searchTreeViewPanel
            // 
            this.searchTreeViewPanel.BackColor = System.Drawing.SystemColors.ScrollBar;
            this.searchTreeViewPanel.Controls.Add(this.chkBx_MatchCase);
            this.searchTreeViewPanel.Controls.Add(this.Label1);
            this.searchTreeViewPanel.Controls.Add(this.txtSearchTxt);
            this.searchTreeViewPanel.Controls.Add(this.btnSearch);
            this.searchTreeViewPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.searchTreeViewPanel.Location = new System.Drawing.Point(0, 219);
            this.searchTreeViewPanel.Name = "searchTreeViewPanel";
            this.searchTreeViewPanel.Size = new System.Drawing.Size(262, 32);
            this.searchTreeViewPanel.TabIndex = 4;
            this.searchTreeViewPanel.Visible = false;
            this.searchTreeViewPanel.VisibleChanged += new System.EventHandler(this.searchTreeViewPanel_VisibleChanged);
            // 
            // chkBx_MatchCase
            // 
            this.chkBx_MatchCase.ForeColor = System.Drawing.Color.Black;
            this.chkBx_MatchCase.Location = new System.Drawing.Point(195, -5);
            this.chkBx_MatchCase.Name = "chkBx_MatchCase";
            this.chkBx_MatchCase.Size = new System.Drawing.Size(64, 46);
            this.chkBx_MatchCase.TabIndex = 4;
            this.chkBx_MatchCase.Text = "Match case";
            // 
            // Label1
            // 
            this.Label1.ForeColor = System.Drawing.Color.Black;
            this.Label1.Location = new System.Drawing.Point(0, 8);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(32, 24);
            this.Label1.TabIndex = 3;
            this.Label1.Text = "Find:";
            this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtSearchTxt
            // 
            this.txtSearchTxt.Location = new System.Drawing.Point(32, 8);
            this.txtSearchTxt.MaxLength = 100;
            this.txtSearchTxt.Name = "txtSearchTxt";
            this.txtSearchTxt.Size = new System.Drawing.Size(119, 20);
            this.txtSearchTxt.TabIndex = 1;
            this.txtSearchTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtSearchTxt_KeyPress);
            // 
            // btnSearch
            // 
            this.btnSearch.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.btnSearch.Image = ((System.Drawing.Image)(resources.GetObject("btnSearch.Image")));
            this.btnSearch.Location = new System.Drawing.Point(157, 8);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(32, 24);
            this.btnSearch.TabIndex = 2;
            this.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnSearch.UseVisualStyleBackColor = false;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // AlarmModeImageList
            // 
            this.AlarmModeImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("AlarmModeImageList.ImageStream")));
            this.AlarmModeImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.AlarmModeImageList.Images.SetKeyName(0, "alertCamera-16X16.gif");
            this.AlarmModeImageList.Images.SetKeyName(1, "alertDome_16x16.gif");
            this.AlarmModeImageList.Images.SetKeyName(2, "ALERTICO.ICO");
            // 
            // RecordingStatusImageList
            // 
            this.RecordingStatusImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("RecordingStatusImageList.ImageStream")));
            this.RecordingStatusImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.RecordingStatusImageList.Images.SetKeyName(0, "");
            this.RecordingStatusImageList.Images.SetKeyName(1, "");
            this.RecordingStatusImageList.Images.SetKeyName(2, "");
            this.RecordingStatusImageList.Images.SetKeyName(3, "yellow.bmp");
            // 
            // ImgListCamType
            // 
            this.ImgListCamType.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ImgListCamType.ImageStream")));
            this.ImgListCamType.TransparentColor = System.Drawing.Color.Transparent;
            this.ImgListCamType.Images.SetKeyName(0, "baseCamera-16X16-noalert.gif");
            this.ImgListCamType.Images.SetKeyName(1, "baseDome_16x16.gif");
            this.ImgListCamType.Images.SetKeyName(2, "ANIKOLE101047629.jpg");
            // 
            // uctrlZTreeViewBtn
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.VideoNavPanel);
            this.Name = "uctrlZTreeViewBtn";
            this.Size = new System.Drawing.Size(262, 251);
            this.Load += new System.EventHandler(this.uctrlZTreeViewBtn_Load);
            this.VideoContextMenu.ResumeLayout(false);
            this.VideoNavPanel.ResumeLayout(false);
            this.searchTreeViewPanel.ResumeLayout(false);
            this.searchTreeViewPanel.PerformLayout();
            this.ResumeLayout(false);

        }
	}
}
