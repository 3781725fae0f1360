/*
 * Aligns the members of a named selection group in the graphics engine. run resolves the group
 * name, suspends every graphics view and makes the engine's selection exactly the group's
 * children. It then groups them, aligns them along AlignAlong and ungroups them before resuming
 * and invalidating the views. IsMatch lets the command answer to the command name
 * AlignSelectedObjects.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Graphics.Interfaces;
using System.ComponentModel;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class AlignSelectedObjectsCommand : ModelCommand
    {
        /// <summary>
        /// Defaults to None, and the value is passed unchanged to AlignSelected.
        /// </summary>
        private AlignFaces m_alignAlong = AlignFaces.None;
        private string m_selectedName = null;

        [StateProperty(FieldTypes.Integer), CategoryAttribute("AlignSelected"), DescriptionAttribute("")]
        public virtual AlignFaces AlignAlong
        {
            get { return m_alignAlong; }
            set { m_alignAlong = value; }
        }

        [StateProperty(FieldTypes.Text), CategoryAttribute("AlignSelected"), DescriptionAttribute("")]
        public virtual string SelectionGroup
        {
            get { return m_selectedName; }
            set { m_selectedName = value; }
        }

        public AlignSelectedObjectsCommand()
        {
            CommandKey = "AlignSelectedObjects";
            // Comma-separated property names; AlignAlong and SelectionGroup are the two that are
            // declared in this class.
            m_dataArgPropertyNames = "ForObjectType,AlignAlong,SelectionGroup,DataPath";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // The engine wrapper is looked up under the key GraphicsEngine and cast directly. A
            // missing or differently typed entry therefore throws here, before any view is
            // suspended.
            GraphicsComm gc = (GraphicsComm)args.Context.CurrentApplication["GraphicsEngine"];
            IGraphicsEngine engine = gc.Engine;

            IRootDocumentComm doc = args.Context.CurrentRootDocument;
            String groupName = this.SelectionGroup;
            // Name precedence is the SelectionGroup property, then a SelectionGroup entry in
            // args.Data, then the engine's current SelectionName. For example, an empty property
            // with no data entry falls back to gc.SelectionName.
            if (String.IsNullOrEmpty(groupName))
                groupName = !args.Data.ContainsKey("SelectionGroup") ? gc.SelectionName : (String)args.Data["SelectionGroup"];
            gc.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            // Clearing first makes the engine's selection exactly the group's children; without
            // it, objects selected earlier would be aligned too.
            engine.DeselectAll();
            ISelectionComm groupSelection = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument).GetSelection(groupName,true, args.Context);
            List<string> selectionNames = new List<string>();
            // A null group leaves the selection empty, and the group, align and ungroup calls
            // below still run.
            if (groupSelection != null)
            {
                foreach (ISelectionComm selected in groupSelection.GetCommChildren<ISelectionComm>(false))
                {
                    engine.Select(selected.DataPath);
                }
            }
            
            // The grouping is temporary, because UnGroupSelected runs right after the alignment.
            engine.GroupSelected();
            engine.AlignSelected(AlignAlong);
            engine.UnGroupSelected();
            // This must pair with the StartSuspendAllGraphicsViews event above; an early return
            // added between them would leave the views suspended.
            gc.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
            gc.FireSimpleEvent("InvalidateGraphicsView", "");
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            // Matches only this exact, case-sensitive name, which equals CommandKey.
            if (args.CommandName == "AlignSelectedObjects")
                return true;
            return false;
        }   
    }
}
