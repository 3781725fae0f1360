using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls {
    /// <summary>
    /// Wrapper control for the property grid.
    /// </summary>
    public partial class CommPropertyCtrl : UserControl {
        /// <summary>
        /// Get the property view
        /// </summary>
        public PropertyGrid PropertyView {
            // Exposes the docked inner grid itself, so callers configure it directly, for example
            // through SelectedObject.
            get { return commPropsCtrl; }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public CommPropertyCtrl() {
            InitializeComponent();
        }

    }
}
