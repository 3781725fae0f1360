/*
 * Acts as the dock container for dockable documents. During InitializeSpec it registers its GUID
 * under "Editor.DockDocument" and "StandardFormPanel.DockedStandardForm" with the
 * "DockingContainer" key. DockableDocumentViewSpec.FireDockDocument builds its command target from
 * "Editor.DockDocument", which is how its DockDocument commands reach this container.
 * HandleCommandEvent looks up the document named in such a command and passes it to Show. Show
 * hands the document to the control proxy when that proxy is itself an IDockableContainer.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Provides a class to display a tab dock container of panels.
    /// </summary>
    public class DockableContainerViewSpec : NodeViewSpec, IDockableContainer
    {
        #region IDockableContainer Members
        /// <summary>
        /// Defaults to false, so a container is not the top-level dock unless this is set.
        /// </summary>
        bool m_isTopLevel = false;
        /// <summary>
        /// If true, docking container will load this form to be the TopLevel dock of the set.
        /// </summary>
        [StateProperty(Base.FieldTypes.Boolean)]
        [Category("StandardFormViewSpec")]
        [Description("If true, dialog is modal.")]
        public virtual bool IsTopLevelDock
        {
            get { return m_isTopLevel; }
            set { m_isTopLevel = value; }
        }
        #endregion

        /// <summary>
        /// Provides a constructor.
        /// </summary>
        public DockableContainerViewSpec()
        {
            m_type = ControlTypes.DockableContainer;
            AppliersRunAt = "BuildSpec";
            ApplierProperties = "IsTopLevelDock";
            Dock = AlignmentTypes.None;
        }

        #region INameItem Members
        /// <summary>
        /// Initializes this instance.
        /// </summary>
        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            IDataSystem dataSystem = context.CurrentApplication.GetDataSystem(context);
            dataSystem.AddDataItem("Editor.DockDocument", "DockingContainer", GUID, context);
            dataSystem.AddDataItem("StandardFormPanel.DockedStandardForm", "DockingContainer", GUID, context);
            base.InitializeSpec(context, recurse);
        }

        public void Show(IDockableDocumentViewSpec doc)
        {
            // When the proxy does not implement IDockableContainer, the call does nothing.
            if (ControlProxy is IDockableContainer)
                (ControlProxy as IDockableContainer).Show(doc);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // The else pairs with the whole condition, so a DockDocument command that has a
            // DockingDocument entry never reaches the base handler, even if no document is found;
            // every other command does.
            if (args.CommandName == "DockDocument" && args.Data.ContainsKey("DockingDocument"))
            {
                // FireDockDocument stores the sender's GUID under DockingDocument, so the lookup
                // uses that GUID as a string. DockableEditorViewSpec instances also match, because
                // they derive from DockableDocumentViewSpec.
                DockableDocumentViewSpec docSpec = FindObject<DockableDocumentViewSpec>(args.Data["DockingDocument"].ToString(), args.Context);
                if (docSpec != null)
                {
                    Show(docSpec);
                    return;
                }
            }
            else
                base.HandleCommandEvent(sender, args);
        }
        #endregion
    }
}
