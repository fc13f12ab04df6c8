/*
 * Creates the verify dialog, building its controls and event handlers through InitializeComponent.
 */
using System.Windows.Forms;

namespace DlgVerifyCtrl
{
    public partial class DlgVerify : Form
    {
        public DlgVerify()
        {
            InitializeComponent();
        }
    }
}
