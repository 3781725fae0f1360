/*
 * Builds WinForms proxy controls for the graphics view types. The spec-based GetNewControl takes
 * the target from the spec's system, defaulting to WinForms when the spec has none. It then
 * creates the proxy through the type-and-target overload and attaches the spec. That overload
 * returns null for any non-WinForms target and for any control type it does not list, so callers
 * must handle null. GetView never supplies a view.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Graphics.WinProxy;
using Welvoro.Comm.Gui.Singletons;

namespace Welvoro.Comm.Graphics.Setup
{
    public class LocalControlFactory : IControlFactory
    {
        public IControlProxy GetNewControl(IViewSpec spec)
        {
            ControlTargets target = ControlTargets.WinForms;
            if(spec.SpecSystem != null)
                target = spec.SpecSystem.ControlTarget;

            // Example: a GraphicsViewportWin spec with no spec system resolves to WinForms and
            // yields a GraphicsViewportWinProxy. The same spec with any other target yields null.
            IControlProxy proxy = GetNewControl(spec.ControlType, target);
            // Guarded because unsupported types return null; the spec is set only on a proxy that
            // exists.
            if(proxy != null)
                proxy.ViewSpec = spec;
            return proxy;
        }

        public IControlProxy GetNewControl(ControlTypes controlType, ControlTargets target) 
        {
            IControlProxy control = null;

            if(target == ControlTargets.WinForms)
            {
                switch(controlType)
                {
                    case ControlTypes.GraphicsMainWin:
                        control = new GraphicsMainWinProxy();
                        break;
                    case ControlTypes.GraphicsPerspectiveWin:
                        control = new GraphicsPerspectiveWinProxy();
                        break;
                    case ControlTypes.GraphicsViewportWin:
                        control = new GraphicsViewportWinProxy();
                        break;
                    case ControlTypes.GraphicsWindowManager:
                        control = new GraphicsWinManWinProxy();
                        break;
                    case ControlTypes.GraphicsWin:
                        control = new GraphicsWinProxy();
                        break;
                    case ControlTypes.Graphics2DWin:
                        control = new Graphics2DWinProxy();
                        break;
                    // Any unlisted control type leaves control null.
                    default: 
                    {
                        break;
                    }
                }
            }

            return control;
        }

        public IViewSpec GetView(ICommBase data, IViewSpec parent)
        {
            return null;
        }
    }
}
