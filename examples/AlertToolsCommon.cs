/*
 * Builds a strip of ZButtons, one per ThemeColor value, where each button reapplies its theme.
 * Applying a theme recolours the strip's buttons, sets the panel background and prints the theme.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using AlertToolsCommon;
using Theme = ZButton.ZButton.ThemeColor;

namespace Examples
{
    /// <summary>Examples.exe AlertToolsCommon [None|Charcoal|BrushedMetal]: a toolbar panel whose ZButtons
    /// are recoloured with the theme (its buttons switch themes), on the theme's ConstVal colours.</summary>
    public static class AlertToolsCommon
    {
        public static void Run(string[] args)
        {
            var form = new Form { Text = "AlertToolsCommon", ClientSize = new Size(330, 50) };
            var bar = new Panel { Dock = DockStyle.Fill };
            form.Controls.Add(bar);
            Action<Theme> apply = theme =>
            {
                ZButtonHelper.changeButtonColor(bar, theme);
                bar.BackColor = theme == Theme.Charcoal ? ConstVal.CHARCOALBKCOLOR : theme == Theme.BrushedMetal ? Color.SteelBlue : ConstVal.NONEBKCOLOR;
                Console.WriteLine("theme " + theme);
            };
            int x = 5;
            // Buttons are 108 pixels apart, so the third spans 221 to 321 within the 330-pixel
            // window.
            foreach (Theme theme in Enum.GetValues(typeof(Theme)))
            {
                var btn = new global::ZButton.ZButton { Text = theme.ToString(), Bounds = new Rectangle(x, 10, 100, 30) };
                btn.Click += (s, e) => apply(theme);
                bar.Controls.Add(btn);
                x += 108;
            }
            // The name is parsed ignoring case. The theme is applied after the buttons are added,
            // so they are recoloured too.
            apply(args.Length > 0 ? (Theme)Enum.Parse(typeof(Theme), args[0], true) : Theme.Charcoal);
            Application.Run(form);
        }
    }
}
