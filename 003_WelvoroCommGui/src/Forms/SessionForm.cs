/*
 * Shows the session of the given context's current application in a PropertyGrid, above a single
 * Close button.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.Forms
{
    /// <summary>
    /// Shows the properties of the session of the given context.
    /// </summary>
    public class SessionForm : Form
    {
        public SessionForm(ICommContext context)
        {
            Text = "Session";
            ShowInTaskbar = false;
            MinimizeBox = false;
            MaximizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(460, 420);

            PropertyGrid grid = new PropertyGrid { Dock = DockStyle.Fill, ToolbarVisible = false };
            // A null context or application leaves the grid empty instead of throwing.
            grid.SelectedObject = context?.CurrentApplication?.Session;
            DialogFooter footer = new DialogFooter();
            // Close returns DialogResult.OK; since there is no cancel, the result carries no
            // choice.
            Button close = new Button { Text = "Close", DialogResult = DialogResult.OK };
            footer.Add(close);
            Controls.Add(grid);
            Controls.Add(footer);
            DaylightTheme.Apply(this);
            footer.Arrange(new List<Button> { close }, this);
        }
    }
}
