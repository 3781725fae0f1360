/*
 * A node view spec whose constructor creates a Canvas control and sets its background to dark
 * grey.
 */
using Welvoro.Comm.Gui.ViewSpecs;
using System.Drawing;

namespace Welvoro.Comm.Gui.UserControls
{
    public class CanvasWrapper : NodeViewSpec
    {
        public CanvasWrapper() :
            base()
        {
            Canvas control = new Canvas();
            control.BackColor = Color.DarkGray;
        }
    }
}
