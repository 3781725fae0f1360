using System.Windows.Forms;

namespace Welvoro.Comm.Gui.Forms
{
    /// <summary>
    /// A borderless window that floats above the others, for content shown over the main window.
    /// </summary>
    public class HoverForm : ExtendedForm
    {
        public HoverForm()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            TopMost = true;
            StartPosition = FormStartPosition.Manual;
        }
    }
}
