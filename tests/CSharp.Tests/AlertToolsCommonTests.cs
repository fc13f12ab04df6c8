/*
 * Checks that ZButtonHelper.changeButtonColor recolours the ZButtons placed directly in a
 * container to the chosen theme, and leaves a plain Button and a ZButton inside a nested panel
 * unchanged.
 */
using System.Drawing;
using System.Windows.Forms;
using AlertToolsCommon;
using Xunit;
using Theme = ZButton.ZButton.ThemeColor;

namespace CSharp.Tests
{
    public class AlertToolsCommonTests
    {
        [Fact]
        public void ContainersZButtonsAreRecoloured()
        {
            using (var panel = new Panel())
            {
                var first = new ZButton.ZButton();
                var second = new ZButton.ZButton();
                var plain = new Button { ForeColor = Color.Green };
                var inner = new Panel();
                var nested = new ZButton.ZButton { ForeColor = Color.Green };
                inner.Controls.Add(nested);
                panel.Controls.AddRange(new Control[] { first, second, plain, inner });

                // Charcoal gives a black gradient top, white text and a lime hover colour. The two
                // Green asserts show that neither ordinary buttons nor ZButtons one level down are
                // reached.
                ZButtonHelper.changeButtonColor(panel, Theme.Charcoal);
                Assert.Equal(Color.Black, second.BackgroundGradientTopColor);
                Assert.Equal(Color.White, second.ForeColor);
                Assert.Equal(Color.Lime, first.ButtonHoverColor);
                Assert.Equal(Color.Green, plain.ForeColor);
                Assert.Equal(Color.Green, nested.ForeColor);

                ZButtonHelper.changeButtonColor(panel, Theme.BrushedMetal);
                Assert.Equal(Color.MediumBlue, first.BackgroundGradientTopColor);
                // Each call overwrites the previous theme, so None after BrushedMetal must bring
                // back the WhiteSmoke top, black text and red hover.
                ZButtonHelper.changeButtonColor(panel, Theme.None);
                Assert.Equal(Color.WhiteSmoke, first.BackgroundGradientTopColor);
                Assert.Equal(Color.Black, first.ForeColor);
                Assert.Equal(Color.Red, first.ButtonHoverColor);
            }
        }
    }
}
