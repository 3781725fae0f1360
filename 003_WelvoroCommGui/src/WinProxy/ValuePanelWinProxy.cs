using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Panel that also holds a value for its spec; the string form is the value's text.
    /// </summary>
    public partial class ValuePanelWinProxy : PanelWinProxy, IValue
    {
        private object m_value;

        public virtual object RawValue
        {
            get { return m_value; }
            set { m_value = value; }
        }

        public virtual string StringValue
        {
            get { return System.Convert.ToString(m_value, System.Globalization.CultureInfo.InvariantCulture); }
            set { m_value = value; }
        }
    }
}
