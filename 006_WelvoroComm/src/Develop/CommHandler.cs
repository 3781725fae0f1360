/*
 * Registers this assembly's converter function with CommFactory and a Windows Forms control
 * factory with GuiSpecManager, then attaches queued startup plugins to the current application.
 * Plugins are queued once, when the type is first used. A construction made while an application
 * exists attaches them and empties the queue.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Singletons;
using System;
using System.Collections.Generic;
using System.Reflection;
using Welvoro.Comm.Develop.Extensions;

namespace Welvoro.Comm.Develop
{
    public class LocalCommHandler
    {
        /// <summary>
        /// Static, so each new instance replaces the delegate held here.
        /// </summary>
        private static CreateCommHandler m_commHandler;
        private static List<IPluginableSystem> s_startupPlugins;
        static LocalCommHandler()
        {
            s_startupPlugins = new List<IPluginableSystem>();
            // Runs once per AppDomain, so the debug plugin is queued a single time however many
            // handlers are built.
            addStartupPlugings();
        }


        public LocalCommHandler()
        {
            m_commHandler = new CreateCommHandler(ConverterCommHandler);
            CommFactory.AddFactory(m_commHandler, Assembly.GetExecutingAssembly());
            Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.AddControlFactory(
                new LocalControlFactory()
                );
            // Done after both factories are registered.
            createStartupPlugings();
        }

        private static void addStartupPlugings()
        {
            s_startupPlugins.Add(new DebugPluginSystem());
        }

        private static void createStartupPlugings()
        {
            // With no current application the queue is kept, so a later construction can still
            // attach the plugins.
            if (ApplicationManager.Instance.CurrentApplication == null) return;
            foreach (IPluginableSystem pl in s_startupPlugins)
            {
                ApplicationManager.Instance.CurrentApplication.AddPlugin(pl);
            }
            // Clearing ensures the plugins are added to only one application, even if more
            // handlers are constructed.
            s_startupPlugins.Clear();
        }

        public static ICommBase ConverterCommHandler(string type)
        {
            ICommBase res = null;
            // Type.GetType returns null for a name it cannot resolve, so an unknown name gives a
            // null result rather than an exception.
            Type cType = Type.GetType(type);
            if (cType != null)
            {
                // The public parameterless constructor is invoked; a converted type without one
                // yields null here.
                res = (ICommBase)cType.GetConstructor(Type.EmptyTypes)?.Invoke(new object[0]);
            }
            return res;
        }
    }

    public class LocalControlFactory : IControlFactory
    {
        public IControlProxy GetNewControl(IViewSpec spec)
        {
            // A spec without a spec system falls back to the Windows Forms target.
            ControlTargets target = spec.SpecSystem?.ControlTarget ?? ControlTargets.WindowsForms;
            IControlProxy control
                = this.GetNewControl(spec.ControlType, target);
            if (control != null)
            {
                // The spec is attached only when a factory produced a control, so a null result
                // passes through unchanged.
                control.ViewSpec = spec;
            }
            return control;
        }

        public IControlProxy GetNewControl(ControlTypes controlType, ControlTargets target)
        {
            IControlProxy res = null;
            // Only the Windows Forms target gets the panel; other targets return null so other factories
            // can answer.
            if (target == ControlTargets.WindowsForms &&
                controlType == ControlTypes.ObjectItemInfoPanel)
            {
                res = new Gui.WinProxy.ObjectItemInfoPanelWinProxy();
            }
            return res;
        }

        /// <summary>
        /// This factory supplies no views for data and always answers null.
        /// </summary>
        public IViewSpec GetView(ICommBase data, IViewSpec parent)
        {
            return null;
        }
    }
}
