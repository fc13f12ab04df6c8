/*
 * Background and foreground colours for three display themes (none, charcoal and brushed metal),
 * paired by name prefix.
 */
using System.Drawing;

namespace AlertToolsCommon
{
    public struct ConstVal
    {
        public static Color NONEBKCOLOR = Color.FromKnownColor(KnownColor.Control); 
        public static Color CHARCOALBKCOLOR = Color.FromArgb(64, 64, 64);     
        /// <summary>
        /// A transparent background lets whatever lies behind the control show through.
        /// </summary>
        public static Color BRUSHMETALBKCOLOR = Color.Transparent;

        public static Color NONEFORECOLOR = Color.Black;
        public static Color CHARCOALFORECOLOR = Color.White;
        public static Color BRUSHMETALFORECOLOR = Color.Black; 

      
    }
}
