namespace Welvoro.CoolSim.Forms.UserControls
{
    /// <summary>
    /// The WPF drawing surface of the 2D canvas form (hosted in its ElementHost): a plain white
    /// canvas that the plant objects are placed on.
    /// </summary>
    public class EnergyCanvas : System.Windows.Controls.UserControl
    {
        public System.Windows.Controls.Canvas Surface { get; private set; }

        public EnergyCanvas()
        {
            Surface = new System.Windows.Controls.Canvas() { Background = System.Windows.Media.Brushes.White, ClipToBounds = true };
            Content = Surface;
        }
    }
}
