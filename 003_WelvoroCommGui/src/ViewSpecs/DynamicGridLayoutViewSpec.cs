using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Provides a class to the DynamicGridLayoutViewSpec.
    /// </summary>
    public class DynamicGridLayoutViewSpec : GridLayoutViewSpec
    {
        /// <summary>
        /// Provides a constructor.
        /// </summary>
        public DynamicGridLayoutViewSpec()
        {
            // Differs from GridLayoutViewSpec only in its control type, which selects which
            // control is created.
            m_type = ControlTypes.DynamicGridLayout;
        }
    }
}
