/*
 * Turns view specs into control proxies and uses a default target when a spec has no spec system.
 */
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Plugins
{
    public class LocalControlFactory : IControlFactory
    {
        public IControlProxy GetNewControl(IViewSpec spec)
        {
            // A missing SpecSystem falls back to WindowsForms (value 0).
            ControlTargets target = spec.SpecSystem?.ControlTarget ?? ControlTargets.WindowsForms;
            // The spec is attached only when a control comes back, so a null proxy is passed
            // straight through.
            IControlProxy control = GetNewControl(spec.ControlType, target);
            if (control != null)
            {
                control.ViewSpec = spec;
            }
            return control;
        }
        public IControlProxy GetNewControl(ControlTypes controlType, ControlTargets target)
        {
            return null;
        }
        public IViewSpec GetView(Welvoro.Comm.Base.ICommBase data, IViewSpec parent)
        {
            return null;
        }
    }

}
