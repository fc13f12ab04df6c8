/*
 * Shows a grid of cells on a user control and lets the user mark or unmark cells with the left
 * mouse button, by clicking or by dragging. The cell size and the control's size set the column
 * and row counts. initializeGrid rebuilds the 0/1 cell array and resets the selected count
 * whenever the cell size or the control size changes. The mouse handlers update one cell at a time
 * and draw its outline at once, while painting, the context menu and the select-all and clear
 * methods redraw every cell. Callers read the selection back either as cell indices numbered from
 * the bottom row or as a packed bitmask.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace GaldaNia {
	/// <summary>
	/// Grid selection mode
	/// </summary>
	public enum GridSelectionMode{
		/// <summary>
		/// Chooses what a left-button press or drag does in processMouseEvent: SELECT sets a cell
		/// to 1, and any other value clears it to 0.
		/// </summary>
		SELECT=0,
		DESELECT=1	
	}


	/// <summary>
	/// Grid control supported modes
	/// </summary>
	public enum GaldaNiaMode{
		/// <summary>
		/// In the code here, INVESTIGATOR fixes a 20 by 15 grid and locks the cell size, and
		/// INTELLIVISION sets 30-pixel cells at construction.
		/// </summary>
		INTELLIVISION=0,
		INVESTIGATOR=1,
		Search=2
	}

	/// <summary>
	/// Summary description for GridControl.
	/// </summary>
	public class GridControl : System.Windows.Forms.UserControl {
		/// <summary>
		/// Cell width and height in pixels, used both to map mouse coordinates to cells and to
		/// place each drawn outline.
		/// </summary>
		private int miGridSizeX=20;
		private int miGridSizeY=20;
		
		/// <summary>
		/// Two separate surfaces from CreateGraphics: one for grid lines, one for cell outlines;
		/// only the line surface is recreated on resize.
		/// </summary>
		private Graphics mGLineGraphics;
		private Graphics mGRectGraphics = null;

		private Pen mPThumbnailMarkRectPen;
		private Pen mPFillRectPen;

		/// <summary>
		/// Cell column and row last hit by the mouse, computed in processMouseEvent.
		/// </summary>
		private int miMouseDownGridX;
		private int miMouseDownGridY;

		private int miTotalSelCells=0;
		
		private int miTotColumnGrids;
		private int miTotRowGrids;

		/// <summary>
		/// Indexed [row][column], holding 1 for a selected cell and 0 otherwise; miTotalSelCells
		/// must match the number of 1s for findSelGridArray to size its output correctly.
		/// </summary>
		private int [][] drawGridCells;
		private int [] selgridCells;

        /// <summary>
        /// Starts false and the menu item that toggles it is hidden, so grid lines are not drawn
        /// unless the flag is flipped through that handler.
        /// </summary>
        private bool mbShowGrid = false;
		private GridSelectionMode mGridSelectionMode;
		private GaldaNiaMode mMode = GaldaNiaMode.INTELLIVISION;
		private bool mbIsMouseDown = false;
		
		private System.Windows.Forms.PictureBox picBefore1;
		private System.Windows.Forms.ContextMenu ctxtmnuGrid;
		private System.Windows.Forms.MenuItem mnuitmClearGrid;
		private System.Windows.Forms.MenuItem mnuitmShowHideGrid;
		private System.Windows.Forms.MenuItem mnuitmSelectAll;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public GridControl() {
			InitializeComponent();
			initGridControl(GaldaNiaMode.INTELLIVISION);
		}
	
		public GridControl(GaldaNiaMode ipMode){
			InitializeComponent();
			initGridControl(ipMode);
		}	

		private void setInvestigatorGridSizes(int numColumns,int numRows){
			this.GridSizeX = this.Width/numColumns;
			this.GridSizeY = this.Height/numRows;
		}

		[Category("Functionality"), Description("Gets or sets the mode of grid cell selection")]
		public GridSelectionMode gridSelectionMode{
			get{
				return mGridSelectionMode;
			}set{
				this.mGridSelectionMode = value;
			}	
		}

		[Category("Functionality"), Description("Gets or sets the mode of operation")]
		public GaldaNiaMode mode{
			get{
				return mMode;	
			}set{
				// The sizes are computed before mMode is assigned because the GridSize setters
				// throw once the mode is INVESTIGATOR. For a 381 by 305 control this gives cells
				// of 19 by 20 pixels, which initializeGrid turns back into 20 columns and 15 rows.
				if(GaldaNiaMode.INVESTIGATOR == value && GaldaNiaMode.INVESTIGATOR != mMode){//investigator
					setInvestigatorGridSizes(20,15);
				}			
				this.mMode = value;	
			}
		}

		[Category("Functionality"), Description("Gets or sets the value GridSizeX")]
		public int GridSizeX{
			get{
				return miGridSizeX;
			}set{
				// Only a real change rebuilds the grid, and rebuilding discards the current
				// selection.
				if(GaldaNiaMode.INVESTIGATOR != mode){
					if(miGridSizeX != value){
						this.miGridSizeX = value;
						initializeGrid();		
						redrawGrid();
					}
				}else{
					throw new InvalidOperationException("The grid box size cannot be changed in investigator mode");
				}
			}
		}	

		[Category("Functionality"), Description("Gets or sets the value GridSizeY")]
		public int GridSizeY{
			get{
				return miGridSizeY;
			}set{
				if(GaldaNiaMode.INVESTIGATOR != mode){
					if(miGridSizeY != value){
						this.miGridSizeY = value;	
						initializeGrid();
						redrawGrid();
					}
				}else{
					throw new InvalidOperationException("The grid box size cannot be changed in investigator mode");
				}
			}
		}	

		[Category("Functionality"), Description("Gets the number of selected cells in the Grid")]
		public int TotalSelCells{
			get{
				return miTotalSelCells;	
			}
		}

		private void initGridControl(GaldaNiaMode ipMode){
					                                           
			// Because mMode still holds its INTELLIVISION default here, the size setters below are
			// accepted and rebuild the grid. Setting mode last lets INVESTIGATOR compute its own
			// sizes from the control's current size.
			mGLineGraphics = this.CreateGraphics();
			mGLineGraphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed;
			mGLineGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;

			mPThumbnailMarkRectPen = new Pen(new SolidBrush(Color.Black),1);

			//rectangle graphics
			mGRectGraphics = this.CreateGraphics();
			mGRectGraphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed;
			mGRectGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;

			mPFillRectPen = new Pen(new SolidBrush(Color.FromArgb(200,255,255,0)));
			
			if(GaldaNiaMode.INTELLIVISION == ipMode){//intellivision
				this.GridSizeX = 30;
				this.GridSizeY = 30;
			}

			this.mGridSelectionMode = GridSelectionMode.SELECT;
			
			this.mode = ipMode;
		}
		
		private void initializeGrid() {
			try {
				// A size of zero or less skips the rebuild and leaves the previous array in place.
				if(GridSizeX > 0 && GridSizeY > 0){
					// Integer division drops partial cells at the right and bottom edges: 381 by
					// 305 pixels with 30-pixel cells gives 12 columns and 10 rows.
					this.miTotColumnGrids = this.Width / this.GridSizeX;
					this.miTotRowGrids = this.Height / this.GridSizeY;
					this.miTotalSelCells = 0;

					drawGridCells = new int[this.miTotRowGrids][];
					for (int i = 0; i < this.miTotRowGrids; i++) {
						drawGridCells[i] = new int[this.miTotColumnGrids];
						for (int j = 0; j < this.miTotColumnGrids; j++)
							drawGridCells[i][j] = 0;
					}

				}
			}
			catch (Exception e) {
				showError(e);
			}
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing ) {
			if( disposing )
				if (components != null) components.Dispose();
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
           
			picBefore1 = new System.Windows.Forms.PictureBox();
			ctxtmnuGrid = new System.Windows.Forms.ContextMenu();
			mnuitmShowHideGrid = new System.Windows.Forms.MenuItem();
			mnuitmSelectAll = new System.Windows.Forms.MenuItem();
			mnuitmClearGrid = new System.Windows.Forms.MenuItem();
			((System.ComponentModel.ISupportInitialize)(this.picBefore1)).BeginInit();
			this.SuspendLayout();
			// 
			// picBefore1
			// 
			this.picBefore1.Location = new System.Drawing.Point(8, 16);
			this.picBefore1.Name = "picBefore1";
			this.picBefore1.Size = new System.Drawing.Size(40, 24);
			this.picBefore1.TabIndex = 0;
			this.picBefore1.TabStop = false;
			this.picBefore1.Visible = false;
			// 
			// ctxtmnuGrid
			// 
			this.ctxtmnuGrid.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						this.mnuitmShowHideGrid,
																						this.mnuitmSelectAll,
																						this.mnuitmClearGrid});
			// 
			// mnuitmShowHideGrid
			// 
			this.mnuitmShowHideGrid.Index = 0;
			this.mnuitmShowHideGrid.Text = "Show/Hide Grid";
			this.mnuitmShowHideGrid.Visible = false;
			this.mnuitmShowHideGrid.Click += new System.EventHandler(this.mnuitmShowHideGrid_Click);
			// 
			// mnuitmSelectAll
			// 
			this.mnuitmSelectAll.Index = 1;
			this.mnuitmSelectAll.Text = "Select All";
			this.mnuitmSelectAll.Click += new System.EventHandler(this.mnuitmSelectAll_Click);
			// 
			// mnuitmClearGrid
			// 
			this.mnuitmClearGrid.Index = 2;
			this.mnuitmClearGrid.Text = "Clear Grid";
			this.mnuitmClearGrid.Click += new System.EventHandler(this.mnuitmClearGrid_Click);
			// 
			// GridControl
			// 
			this.ContextMenu = this.ctxtmnuGrid;
			this.Controls.Add(this.picBefore1);
			this.Name = "GridControl";
			this.Size = new System.Drawing.Size(381, 305);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.GridControl_MouseDown);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.GridControl_MouseMove);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.GridControl_Paint);
			this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.GridControl_MouseUp);
			this.SizeChanged += new System.EventHandler(this.GridControl_SizeChanged);
			((System.ComponentModel.ISupportInitialize)(this.picBefore1)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		private void drawGrid() {
			try {
				lock (this)
				{
					if (mbShowGrid == true)
					{
						if (this.miTotColumnGrids > 0 && this.miTotRowGrids > 0 && GridSizeY > 0 && GridSizeX > 0)  {
							//draw the column  grids
							for (int i = 0; i <= this.miTotColumnGrids + 1; i++)  {
								mGLineGraphics.DrawLine(this.mPThumbnailMarkRectPen, new Point(GridSizeX * i, 0), new Point(GridSizeX * i, this.Height));
							}

							//draw the Row grids
							for (int i = 0; i <= this.miTotRowGrids + 1; i++)  {
								mGLineGraphics.DrawLine(this.mPThumbnailMarkRectPen, new Point(0, GridSizeY * i), new Point(this.Width, GridSizeY * i));
							}
						}
					}
				}
			}
			catch (Exception e) {
				showError(e);
			}
		}
		private void showError(Exception ex) {
			MessageBox.Show(ex. 	Source + "\n" + ex.Message + "\n" + ex.StackTrace);
		}

		private void processMouseEvent(MouseEventArgs e)
		{
			// Only the left button changes cells. Pixel coordinates map to a cell by integer
			// division, so with 30-pixel cells the point (65, 40) is column 2, row 1.
			if (e.Button.Equals(MouseButtons.Left)){
				Point ptMouse = new Point(e.X, e.Y);
				this.miMouseDownGridX = ptMouse.X / GridSizeX;
				this.miMouseDownGridY = ptMouse.Y / GridSizeY;

				if (miMouseDownGridY <= drawGridCells.GetUpperBound(0) && miMouseDownGridX <= drawGridCells[0].GetUpperBound(0) && miMouseDownGridX >= 0 && miMouseDownGridY >= 0){
					// The count changes only when a cell actually flips, so dragging back and
					// forth over a cell that is already selected does not count it twice.
					bool lbCountChanged = false;
					if(GridSelectionMode.SELECT == mGridSelectionMode){
						if (drawGridCells[miMouseDownGridY][miMouseDownGridX] != 1){
							drawGridCells[miMouseDownGridY][miMouseDownGridX] = 1;
							miTotalSelCells++;
							lbCountChanged = true;
						}
					}else{
						if (drawGridCells[miMouseDownGridY][miMouseDownGridX] != 0){
							drawGridCells[miMouseDownGridY][miMouseDownGridX] = 0;
							miTotalSelCells--;
							lbCountChanged = true;
						}
					}
					if(lbCountChanged){
						Color llCellColor = drawGridCells[miMouseDownGridY][miMouseDownGridX] == 0 ? Color.Black : Color.Yellow;
						// The outline is inset by one pixel inside the cell: cell (2, 1) with
						// 30-pixel cells is drawn at (61, 31), 28 by 28, yellow if selected and
						// black otherwise.
						mGRectGraphics.DrawRectangle(new Pen(llCellColor, 1.5f), miMouseDownGridX * GridSizeX + 1, miMouseDownGridY * GridSizeY + 1, GridSizeX - 2, GridSizeY - 2);
					}
				}
			}
		}

		/// <summary>
		/// On MouseDown - a grid cell is selected
		/// </summary>
		private void GridControl_MouseDown(object sender, MouseEventArgs e)
		{
			// The flag set here lets MouseMove keep applying the selection mode until MouseUp
			// clears it.
			this.mbIsMouseDown = true;
			processMouseEvent(e);
		}

		/// <summary>
		/// Prepaint
		/// </summary>
		protected override void OnPaint(PaintEventArgs pevent){
			// Grid lines go first so the cell outlines are drawn over them. Both draw through the
			// stored Graphics objects rather than the one in pevent.
			drawGrid();
			fillGrid();
		}

		/// <summary>
		/// Finds the Currently Selected GridArray
		/// </summary>
		/// <returns>true or false</returns>
		private bool findSelGridArray(){
			
			try{
				// The output is sized from miTotalSelCells, so any exception while filling it, for
				// example an index beyond that size, makes the method return false.
				selgridCells = new int[miTotalSelCells];
				int liCount = 0;

				for (int i = 0; i < miTotRowGrids; i++){
					for (int j = 0; j < miTotColumnGrids; j++){
						if (drawGridCells[i][j] > 0) {
							// Rows are numbered from the bottom: with 12 columns and 10 rows, cell
							// (row 0, column 3) gives 120 - 12 + 3 = 111, and cell (row 9, column
							// 3) gives 3.
							selgridCells[liCount] = miTotColumnGrids * miTotRowGrids - (i + 1)*miTotColumnGrids + j;
							liCount++;
						}
					}
				}
				return true;
			}catch{
				return false;
			}
		}

		/// <summary>
		/// Gets the Currently Selected GridArray
		/// </summary>
		/// <returns>array of ints</returns>
		public int [] getSelGridArray(){
			// The success flag is ignored, and the array is returned as findSelGridArray left it.
			findSelGridArray();
			return selgridCells;
		}

		/// <summary>
		/// Gets the Currently Selected GridArray in the form of an bitmask array 
		/// </summary>
		/// <returns>array of ints</returns>
		public int [] getSelGridBytewiseBitmask(){
			
			// Each int holds 8 cells in row-major order from the top left, first cell in bit 7
			// (value 128). For 300 cells this is 300 / 8 + 1 = 38 ints, the last holding 4 cells;
			// for 64 cells the ninth int stays zero.
			int [] tBytewiseGridArray = new int[miTotRowGrids * miTotColumnGrids/8+1];
			Array.Clear(tBytewiseGridArray,0,tBytewiseGridArray.Length);

			int count = 7;
			int bytewiseIndex = 0;

			for(int i=0;i<miTotRowGrids;i++){
				for(int j=0;j<miTotColumnGrids;j++){
					if (drawGridCells[i][j] > 0) {
						tBytewiseGridArray[bytewiseIndex]|=(1 << count);
					}
					count -= 1;
					if(count < 0){
						bytewiseIndex+=1;
						count = 7;
					}
				}
			}
			return tBytewiseGridArray;
		}

		private void GridControl_Paint(object sender, System.Windows.Forms.PaintEventArgs e){
		}

		/// <summary>
		/// OnChange of size of the control
		/// </summary>
		private void GridControl_SizeChanged(object sender, System.EventArgs e){
			// Rebuilding on resize clears the selection and recomputes the column and row counts
			// before the line surface is recreated.
			initializeGrid();
			mGLineGraphics = this.CreateGraphics();
		}

		private void mnuitmClearGrid_Click(object sender, System.EventArgs e){
			this.deSelectAllCells();
		}

		private void mnuitmSelectAll_Click(object sender, System.EventArgs e){
			this.selectAllCells();		
		}

		/// <summary>
		/// De Selects all Grid Cells
		/// </summary>
		public void deSelectAllCells(){
			clearGrid();
			redrawGrid();
		}

		/// <summary>
		/// Selects all Grid Cells
		/// </summary>
		public void selectAllCells(){
			// The cell data and the count are changed first, then the whole control is repainted
			// to show them.
			selectAllGrid();
			redrawGrid();
		}

		private void fillGrid(){
			//draw the filled ones
			if(drawGridCells != null){
				for (int i = 0; i < miTotRowGrids; i++) {
						for (int j = 0; j < miTotColumnGrids; j++) {
							Color llCellColor = drawGridCells[i][j] == 0 ? Color.Black : Color.Yellow;
							mGRectGraphics.DrawRectangle(new Pen(llCellColor, 1.5f), j * GridSizeX + 1, i * GridSizeY + 1, GridSizeX - 2, GridSizeY - 2);
						}
				}
			}
		}

		/// <summary>
		/// Clear Grid data
		/// </summary>
		private void clearGrid(){
			// Expects drawGridCells to have been built by initializeGrid for the current column
			// and row counts.
			for (int i = 0; i < miTotRowGrids; i++) {
				for (int j = 0; j < miTotColumnGrids; j++) {
					this.drawGridCells[i][j] = 0;
				}
			}
			this.miTotalSelCells = 0;
		}
		
		/// <summary>
		/// Selects all Grid Cells
		/// </summary>
		private void selectAllGrid(){
			for (int i = 0; i < miTotRowGrids; i++) {
				for (int j = 0; j < miTotColumnGrids; j++) {
					this.drawGridCells[i][j] = 1;
				}
			}
			// Every cell is now 1, so the count is the full cell total, for example 12 * 10 = 120.
			this.miTotalSelCells = miTotRowGrids * miTotColumnGrids;
		}

		/// <summary>
		/// Re Draw the entire Grid
		/// </summary>
		private void redrawGrid(){
			// Refresh repaints at once through OnPaint, which draws lines and outlines; drawGrid
			// then runs a second time afterwards.
			this.Refresh();
			drawGrid();
		}
		
		private void mnuitmShowHideGrid_Click(object sender, System.EventArgs e){
			mbShowGrid = !mbShowGrid;
		    redrawGrid();
			fillGrid();

		}

		private void GridControl_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e){
			if(mbIsMouseDown == true){
				processMouseEvent(e);
			}
		}

		private void GridControl_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e){
			mbIsMouseDown = false;
		}
	}
}
