using System;
using System.Windows.Forms;

namespace Mivibex.Lib
{
	/// <summary>
	/// Support class and static methods used by other classes
	/// </summary>
	public class SupportClass
	{
		public SupportClass()
		{
		}
		
		/// <summary>
		/// Each character of delimStr is a separate delimiter, not the whole string. Adjacent
		/// delimiters produce empty entries, for example "a,,b" with "," gives three parts. A null
		/// delimStr throws.
		/// </summary>
		public string[] splitString(string parentString, string delimStr)
		{
			string[] splittedStr = null;
			
			char[] separator = delimStr.ToCharArray();

			splittedStr = parentString.Split(separator);
			return splittedStr;
		}

		public void showMessageBox(string sMessage, string psApplName)
		{
			MessageBox.Show(sMessage, psApplName, MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		public void showError(string sMessage, string psApplName)
		{
			MessageBox.Show(sMessage, psApplName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

		public void showError(Exception ex, string psApplName)
		{
			// The message and the exception's source are shown on two lines.
			MessageBox.Show(ex.Message + "\n" + ex.Source, psApplName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

		public System.Windows.Forms.DialogResult showConfirmExit(string sMessage, string psApplName)
		{
			// The message argument is ignored. OK and Cancel are offered, so the result is OK only
			// when the user confirms.
			return MessageBox.Show("Are you sure you want to Exit?", psApplName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question);
		}

		public System.Windows.Forms.DialogResult showQueryMessageBox(string sMessage, string psApplName)
		{
			return MessageBox.Show(sMessage, psApplName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
		}

		public string getLibraryVersion()
		{
			return "2.0.0";
		}

		public string getShortFileName(string pstrFileName)
		{
			// Keeps the text after the last backslash. With no backslash LastIndexOf gives -1, so
			// the whole string is returned; for "C:\maps\a.bmp" the result is "a.bmp". Forward
			// slashes are not treated as separators.
			return pstrFileName.Substring(pstrFileName.LastIndexOf("\\")+1);
		}
	}
}
