using System;
using System.Windows.Forms;

namespace LorlaTra {
	public class SupportClass {
		/// <summary>
		/// Each character of delimStr splits on its own. Example: "a|b,c" with "|," gives
		/// {"a","b","c"}.
		/// </summary>
		public String[] splitString(String parentString, String delimStr) {
			String[] lcoTokens = null;

			char[] delim = delimStr.ToCharArray();

			lcoTokens = parentString.Split(delim);
			return lcoTokens;
		}

		/// <summary>
		///   shows the message in a simple message box with OK button
		/// </summary>
		/// <param name="sMessage">The message string to be shown</param>
		/// <param name="psApplName">Application name to be shown as Title of the message box</param>
		public void showMessageBox(String sMessage, String psApplName) {
			MessageBox.Show(sMessage, psApplName, MessageBoxButtons.OK, MessageBoxIcon.Information);
		}
	    public void showError(String sMessage, String psApplName) {
			MessageBox.Show(sMessage, psApplName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}

		public void showError(Exception ex, String psApplName) {
			// Source is appended after a line break, so the box shows both the message and the
			// failing assembly or object.
			MessageBox.Show(ex.Message + "\n" + ex.Source, psApplName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}

		/// <summary>
		/// sMessage is ignored and the prompt text is fixed. OK and Cancel buttons are offered, so
		/// the user may decline.
		/// </summary>
		public DialogResult showConfirmExit(String sMessage, String psApplName) {
			return MessageBox.Show("Are you sure you want to Exit?", psApplName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question);
		}

		public DialogResult showQueryMessageBox(String sMessage, String psApplName) {
			return MessageBox.Show(sMessage, psApplName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
		}

		public String getLibraryVersion() {
			return "2.1.0";
		}
		
		public String getShortFileName(String pstrFileName) {
			// When there is no backslash, LastIndexOf gives -1 and the whole string is returned.
			return pstrFileName.Substring(pstrFileName.LastIndexOf("\\") + 1);
		}
	}
}
