/*
 * Registers a reflection-based factory for communications objects and a control factory, then
 * hands queued startup plugins to the current application. The static constructor queues the
 * plugins once, and each instance constructor registers both factories again and delivers whatever
 * is still queued.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Plugins
{
    /// <summary>
    /// Communications component for loading Communications objects.
    /// </summary>
    public class LocalCommHandler
    {
        /// <summary>
        /// Holds the delegate passed to CommFactory, and each instance constructor overwrites it.
        /// </summary>
        private static CreateCommHandler m_commHandler;
        private static List<IPluginableSystem> s_startupPlugins;

        static LocalCommHandler()
        {
            s_startupPlugins = new List<IPluginableSystem>();
            addStartupPlugings();
        }

        public LocalCommHandler()
        {
            m_commHandler = ConverterCommHandler;
            CommFactory.AddFactory(m_commHandler, Assembly.GetExecutingAssembly());
            GuiSpecManager.Instance.AddControlFactory(new LocalControlFactory());
            createStartupPlugings();
        }
        private static void addStartupPlugings()
        {
            s_startupPlugins.Add(new BasicPluginSystem());
        }
        private static void createStartupPlugings()
        {
            // With no current application the queue is kept, so a later instance can still deliver
            // it.
            if (ApplicationManager.Instance.CurrentApplication == null)
            {
                return;
            }
            foreach (var plugin in s_startupPlugins) 
            {
                ApplicationManager.Instance.CurrentApplication.AddPlugin(plugin);
            }
            // Clearing keeps later instances from adding the same plugin objects again.
            s_startupPlugins.Clear();
        }
        public static ICommBase ConverterCommHandler(string type)
        {
            ICommBase retVal = null;
            // Type.GetType returns null for a name it cannot resolve, which gives a null result
            // here instead of an exception.
            Type classType = Type.GetType(type);
            if (classType != null)
            {
                retVal = (ICommBase)classType.GetConstructors()[0].Invoke(null);
            }
            return retVal;

        }
    }
}
