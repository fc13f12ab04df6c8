/*
 * Checks whether a string consists solely of decimal digits.
 */
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace com.mivibex.BeltaLin
{
    public static class Utility
    {
        private static Regex _isNumber = new Regex(@"^\d+$");


        /// <summary>
        /// Only one or more digits match, so "", "-5" and "1.0" return false. A null argument
        /// throws ArgumentNullException from Regex.Match.
        /// </summary>
        public static bool IsInteger(string theValue)
        {
            Match m = _isNumber.Match(theValue);
            return m.Success;
        }
    }
}
