/*
 * Recolours each ZButton that sits directly in a container to match a chosen theme, setting its
 * gradient, border, text and hover colours. Only immediate children are visited, so buttons inside
 * nested panels stay unchanged unless the method is also called on those panels.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using ZButton;

namespace AlertToolsCommon
{
    public struct ZButtonHelper
    {
        public static void changeButtonColor(Control CtrlContainer, ZButton.ZButton.ThemeColor tcColor)
        {
            foreach (Control ctrlChild in CtrlContainer.Controls)
            {
                // The runtime type name must equal "ZButton.ZButton" exactly, so a subclass of
                // ZButton has a different name and is skipped.
                if (ctrlChild.GetType().ToString().Equals("ZButton.ZButton") == true)
                {
                    
                    // None gives a light grey gradient with black text and a red hover colour.
                    // Charcoal gives a black-to-grey gradient and BrushedMetal a blue gradient,
                    // both with white text and a lime hover colour. Any other theme value leaves
                    // the button as it was.
                    if (tcColor == ZButton.ZButton.ThemeColor.None)
                    {

                        ((ZButton.ZButton)ctrlChild).BackgroundGradientTopColor = Color.WhiteSmoke;
                        ((ZButton.ZButton)ctrlChild).BackgroundGradientBottomColor = Color.FromKnownColor(KnownColor.GrayText);
                       ((ZButton.ZButton)ctrlChild).BorderGradientBottomColor = Color.FromArgb(229, 219, 196);
                       ((ZButton.ZButton)ctrlChild).BorderGradientTopColor = Color.Gray;


                        ((ZButton.ZButton)ctrlChild).ForeColor = Color.Black;
                        ((ZButton.ZButton)ctrlChild).ButtonHoverColor = Color.Red ;
                        
                    }
                    else if (tcColor == ZButton.ZButton.ThemeColor.Charcoal)
                    {
                        ((ZButton.ZButton)ctrlChild).BackgroundGradientTopColor = Color.Black;
                        ((ZButton.ZButton)ctrlChild).BackgroundGradientBottomColor = Color.Gray;
                        ((ZButton.ZButton)ctrlChild).BorderGradientBottomColor = Color.FromArgb(229, 219, 196);
                        ((ZButton.ZButton)ctrlChild).BorderGradientTopColor = Color.Gray;

                        ((ZButton.ZButton)ctrlChild).ForeColor = Color.White;
                        ((ZButton.ZButton)ctrlChild).ButtonHoverColor = Color.Lime ;
                    }
                    else if (tcColor == ZButton.ZButton.ThemeColor.BrushedMetal)
                    {
                        ((ZButton.ZButton)ctrlChild).BackgroundGradientTopColor = Color.MediumBlue;
                       ((ZButton.ZButton)ctrlChild).BackgroundGradientBottomColor = Color.LightSteelBlue;
                       ((ZButton.ZButton)ctrlChild).BorderGradientBottomColor = Color.Gray;
                       ((ZButton.ZButton)ctrlChild).BorderGradientTopColor = Color.Gray ;


                       ((ZButton.ZButton)ctrlChild).ForeColor = Color.White ;
                       ((ZButton.ZButton)ctrlChild).ButtonHoverColor = Color.Lime;
                    }
                    }
                
            }
        }
    }
}
