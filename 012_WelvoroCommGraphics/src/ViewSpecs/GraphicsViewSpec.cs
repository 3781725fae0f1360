/*
 * Defines a tab-type view spec for graphics that holds an integer AASamples value, which starts at
 * zero. InitializeSpec only forwards to the TabViewSpec base, so this class stores the value but
 * never applies it.
 */
namespace Welvoro.Comm.Graphics.ViewSpecs
{
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Gui.ViewSpecs;
    using Welvoro.Comm.Gui.WinProxy;
    using Welvoro.Comm.Gui.Interfaces;

    using Welvoro.Graphics.Interfaces;
    using Welvoro.Graphics.Web;
    using Welvoro.Comm.Graphics.Interfaces;

    public class GraphicsViewSpec : TabViewSpec
    {
        /// <summary>
        /// Backing store for AASamples; the setter keeps any int as given, with no range check.
        /// </summary>
        private int m_aaSamples;

        public int AASamples
        {
            get { return m_aaSamples; }
            set { m_aaSamples = value; }
        }

        public GraphicsViewSpec()
        {
            m_aaSamples = 0;
            m_type = ControlTypes.Tab;
        }

        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            base.InitializeSpec(context, recurse);
        }
    }
}
