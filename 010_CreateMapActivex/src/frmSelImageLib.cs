/*
 * A fixed-size modal dialog seeded from its parent's current library; its OK and Cancel buttons
 * set DialogResult, so Enter and Escape also close it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace CreateMapActivex
{
	/// <summary>
	/// Dialog for choosing the device icon library (images\Lib1 or images\Lib2) of a MapCreator.
	/// ImgLib holds the chosen library once the dialog closes with OK.
	/// </summary>
	public class frmSelImageLib : System.Windows.Forms.Form
	{
		private System.Windows.Forms.RadioButton rdoLib1;
		private System.Windows.Forms.RadioButton rdoLib2;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		internal MapCreator parentFrm;

		public frmSelImageLib(MapCreator parent)
		{
			// Must come before the ImgLib assignment, whose setter writes to the radio buttons
			// created here.
			InitializeComponent();
			this.parentFrm = parent;
			this.ImgLib = parent.CurrImageLib;
		}

		/// <summary>
		/// The library that is checked in the dialog.
		/// </summary>
		public EImageLib ImgLib
		{
			// Reads as Lib1 whenever Lib2 is unchecked, even when neither button is checked.
			get { return this.rdoLib2.Checked ? EImageLib.Lib2 : EImageLib.Lib1; }
			set
			{
				// A value other than Lib1 or Lib2 unchecks both buttons.
				this.rdoLib1.Checked = value == EImageLib.Lib1;
				this.rdoLib2.Checked = value == EImageLib.Lib2;
			}
		}

		private void InitializeComponent()
		{
			this.rdoLib1 = new System.Windows.Forms.RadioButton();
			this.rdoLib2 = new System.Windows.Forms.RadioButton();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.rdoLib1.Location = new System.Drawing.Point(16, 12);
			this.rdoLib1.Name = "rdoLib1";
			this.rdoLib1.Size = new System.Drawing.Size(200, 20);
			this.rdoLib1.Text = "Image Library 1 (blue)";
			this.rdoLib2.Location = new System.Drawing.Point(16, 36);
			this.rdoLib2.Name = "rdoLib2";
			this.rdoLib2.Size = new System.Drawing.Size(200, 20);
			this.rdoLib2.Text = "Image Library 2 (brown)";
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Location = new System.Drawing.Point(56, 68);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(75, 23);
			this.btnOK.Text = "OK";
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(140, 68);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 23);
			this.btnCancel.Text = "Cancel";
			this.AcceptButton = this.btnOK;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(232, 102);
			this.Controls.Add(this.rdoLib1);
			this.Controls.Add(this.rdoLib2);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmSelImageLib";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Select Image Library";
			this.ResumeLayout(false);
		}
	}
}
