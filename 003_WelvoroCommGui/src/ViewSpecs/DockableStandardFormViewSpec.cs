/*
 * Shows a standard form panel inside a dock, placed at the bottom by default. After the base
 * build, buildSpec registers its GUID under "StandardPanelClosingResults" with the
 * "DockableStandard" key. HandleCommandEvent intercepts the StandardPanelClosingResults command.
 * When HideOnClose is false, the spec is prepared for close-out and then closed out; otherwise
 * only the proxy's element is destroyed. Every other command goes to the base handler.
 */
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Provides a class to display a docked panel of type DockableContributor.
    /// </summary>
    public class DockableStandardFormViewSpec : StandardFormPanelViewSpec, IDockableDocumentViewSpec
    {
        /// <summary>
        /// True by default, so a close result destroys only the control element and does not close
        /// out the spec.
        /// </summary>
        protected bool m_hideOnClose = true;
        /// <summary>
        /// If true, dialog will hide when closed.
        /// </summary>
        [StateProperty(Base.FieldTypes.Boolean)]
        [Category("StandardFormViewSpec")]
        [Description("If true, dialog will hide when closed.")]
        public virtual bool HideOnClose
        {
            get { return m_hideOnClose; }
            set { m_hideOnClose = value; }
        }
        

        /// <summary>
        /// Provides a constructor.
        /// </summary>
        public DockableStandardFormViewSpec()
        {
            m_type = ControlTypes.DockableStandardForm;
            // Default settings
            Dock = AlignmentTypes.DockBottom;
            Width = 500;
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "StandardPanelClosingResults")
            {
                if (HideOnClose == false)
                {
                    PrepareForCloseOut(args.Context);
                    this.CloseOut(args.Context);
                }
                else
                    ControlProxy.DestroyElement();

                // Returning here keeps the base handler from seeing the closing command in either
                // branch.
                return;
            }

            base.HandleCommandEvent(sender, args);
        }

        #region ObjectContext overrides
        /// <summary>
        /// Builds the contained spec.
        /// </summary>
        /// <param name="context">The context.</param>
        protected override void buildSpec(ICommContext context)
        {
            base.buildSpec(context);

            // Runs after base.buildSpec, so the registration follows the base class's build step.
            context.CurrentApplication.GetDataSystem(context).AddDataItem("StandardPanelClosingResults", "DockableStandard", GUID, context);
        }
        #endregion
    }
}
