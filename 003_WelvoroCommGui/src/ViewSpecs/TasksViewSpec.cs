/*
 * Declares a node view spec whose constructor is empty. Unlike its siblings it sets no control
 * type, so m_type stays as the base constructor left it.
 */
using System.Collections.Concurrent;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Extensions;
using static System.Net.Mime.MediaTypeNames;
using Welvoro.Comm.Gui.ViewSpecGroups;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class TasksViewSpec : NodeViewSpec
    {
        public TasksViewSpec()
        {
        }
    }
}
