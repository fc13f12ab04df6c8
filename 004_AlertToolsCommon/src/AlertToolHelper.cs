/*
 * Static helpers that split a string on single-character delimiters and ask the user yes/no or
 * yes/no/cancel questions in a modal message box.
 */
using System;
using System.Windows.Forms;

namespace AlertToolsCommon
{
    public struct AlertToolHelper
    {

        public static String[] splitString(String parentString, String delimStr)
        {
            String[] splitArray = null;

            // Each character of delimStr is a separate delimiter, so ",;" splits "a,b;c" into
            // three parts; adjacent delimiters yield empty entries.
            char[] charDelimiters = delimStr.ToCharArray();

            splitArray = parentString.Split(charDelimiters);
            return splitArray;
        }

        public static DialogResult showYNQueryMessageBox(String strAPPNAME, String sMessage)
        {
            return MessageBox.Show(sMessage, strAPPNAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
        }

        public static DialogResult showYNCQueryMessageBox(String strAPPNAME, String sMessage)
        {
            return MessageBox.Show(sMessage, strAPPNAME, MessageBoxButtons.YesNoCancel , MessageBoxIcon.Question);
        }
    }
}
