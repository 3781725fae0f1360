/*
 * Describes a tree view control spec whose set-up and command handling pass unchanged to the base.
 * HookChildren must be called explicitly. It walks the TreeItemViewSpec children returned by
 * GetCommChildren and subscribes the overridable child_AddChild and child_RemoveChild handlers to
 * each child's add and remove events. Those handlers do nothing here until a subclass overrides
 * them.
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
    public class TreeViewSpec : NodeViewSpec
    {       
        public TreeViewSpec()
        {
            m_type = ControlTypes.TreeView;
        }

        protected override void initializeSpec(ICommContext context)
        {
            base.initializeSpec(context);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
        }
        
        public virtual void HookChildren(ICommContext context)
        {
            foreach (var child in GetCommChildren<TreeItemViewSpec>(true))
            {
                // Each child is cast to ContainerComm to reach its events, so a child of another
                // type throws InvalidCastException. Calling HookChildren twice subscribes each
                // handler twice.
                var t = (ContainerComm)child;
                t.AddChild += new AddChildHandler(child_AddChild);
                t.RemoveChild += new RemoveChildHandler(child_RemoveChild);
            }
        }
        protected virtual void child_RemoveChild(ICommBase comm)
        {

        }
        protected virtual void child_AddChild(ICommBase comm)
        {

        }
    }
}
