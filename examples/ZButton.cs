/*
 * Shows one ZButton per BUTTON_STYLE value in a row, all sharing one drawn icon.
 * ZButtonHelper.changeButtonColor then recolours them together on the form, using a theme parsed
 * from the first argument (Charcoal when none is given).
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using AlertToolsCommon;

namespace Examples
{
    /// <summary>Examples.exe ZButton [None|Charcoal|BrushedMetal]: one ZButton of each style, recoloured
    /// with the given theme as the program's own helper does it.</summary>
    public static class ZButton
    {
        public static void Run(string[] args)
        {
            // Parsing ignores case, and an unknown theme name throws before the form opens.
            var theme = args.Length > 0 ? (global::ZButton.ZButton.ThemeColor)Enum.Parse(typeof(global::ZButton.ZButton.ThemeColor), args[0], true)
                                        : global::ZButton.ZButton.ThemeColor.Charcoal;
            var icon = new Bitmap(16, 16);
            // A 15-pixel ellipse fits inside the 16x16 bitmap, and this one bitmap is shared by
            // every button.
            using (var g = Graphics.FromImage(icon)) g.FillEllipse(Brushes.Orange, 0, 0, 15, 15);
            var form = new Form { Text = "ZButton: " + theme, ClientSize = new Size(360, 60), BackColor = Color.DimGray };
            int x = 10;
            foreach (global::ZButton.ZButton.BUTTON_STYLE style in Enum.GetValues(typeof(global::ZButton.ZButton.BUTTON_STYLE)))
            {
                var btn = new global::ZButton.ZButton { Text = style.ToString(), drawMode = style, Image = icon, Bounds = new Rectangle(x, 15, 105, 30) };
                btn.Click += (s, e) => Console.WriteLine("clicked " + ((Control)s).Text);
                form.Controls.Add(btn);
                // Each button is 105 px wide with a 10 px gap, so the third sits at x = 240.
                x += 115;
            }
            // Called after all the buttons are added, so the helper reaches each of them.
            ZButtonHelper.changeButtonColor(form, theme);
            // Controls[0] is the first button added.
            Console.WriteLine("theme " + theme + ": top " + ((global::ZButton.ZButton)form.Controls[0]).BackgroundGradientTopColor);
            Application.Run(form);
        }
    }
}
