/*
 * A user control with only designer-set look and no behaviour.
 */
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls
{
    public partial class Canvas : UserControl
    {
        public Canvas()
        {
            InitializeComponent();
        }
    }
}
