/*
 * Closes the gaps between the members of a named selection group along one axis. run resolves the
 * group name, suspends the graphics views and makes the engine's selection the group's children.
 * It then groups them, closes the gaps along AlongAxis and ungroups them. Finally it resumes the
 * views and raises the command's own event rather than invalidating the view. IsMatch accepts only
 * the command name CloseGapsOnSelectedObjects.
 */
using System;
using Welvoro.Comm.Graphics.Interfaces;
using System.ComponentModel;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class CloseGapsOnSelectedObjectsCommand : ModelCommand
    {
        /// <summary>
        /// Defaults to X when no value is supplied.
        /// </summary>
        private AxisDirection m_closeGapsAlongAxis = AxisDirection.X;
        private String m_selectedName = null;

        [StateProperty(FieldTypes.Integer), CategoryAttribute("CloseGapsOnSelectedObjects"), DescriptionAttribute("Direction of gap closing.")]
        public virtual AxisDirection AlongAxis
        {
            get { return m_closeGapsAlongAxis; }
            set { m_closeGapsAlongAxis = value; }
        }

        [StateProperty(FieldTypes.Text), CategoryAttribute("CloseGapsOnSelectedObjects"), DescriptionAttribute("")]
        public virtual String SelectionGroup
        {
            get { return m_selectedName; }
            set { m_selectedName = value; }
        }

        public CloseGapsOnSelectedObjectsCommand()
        {
            CommandKey = "CloseGapsOnSelectedObjects";
            // The listed names match the property names.
            m_dataArgPropertyNames = "ForObjectType,AlongAxis,SelectionGroup,DataPath";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            GraphicsComm gc = (GraphicsComm)args.Context.CurrentApplication["GraphicsEngine"];
            IGraphicsEngine engine = gc.Engine;

            IRootDocumentComm doc = args.Context.CurrentRootDocument;
            String groupName = this.SelectionGroup;
            // Precedence is the SelectionGroup property, then the SelectionGroup entry in
            // args.Data, then gc.SelectionName.
            if (String.IsNullOrEmpty(groupName))
                groupName = !args.Data.ContainsKey("SelectionGroup") ? gc.SelectionName : (String)args.Data["SelectionGroup"];

            gc.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            // Deselecting first keeps objects selected earlier out of the gap closing.
            engine.DeselectAll();
            ISelectionComm groupSelection = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument).GetSelection(groupName, true, args.Context);
            // With a null group nothing is selected, but the engine calls below still run on the
            // empty selection.
            if (groupSelection != null)
            {
                foreach (ISelectionComm selected in groupSelection.GetCommChildren<ISelectionComm>(false))
                {
                    engine.Select(selected.DataPath);
                }
            }

            engine.GroupSelected();
            // AlongAxis holds a comm-level AxisDirection, which
            // GeometryComm.GetGraphicsAxisDirection converts for the engine call.
            engine.CloseGapsOnSelected(GeometryComm.GetGraphicsAxisDirection(this.AlongAxis));
            engine.UnGroupSelected();
            // Pairs with StartSuspendAllGraphicsViews above; keep both on every path.
            gc.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
            // Unlike the align command, no InvalidateGraphicsView event is fired here; the
            // command's own event is raised in its place.
            RaiseEvent(sender, args.Context);
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            if (args.CommandName == "CloseGapsOnSelectedObjects")
                return true;
            return false;
        }
    }
}
