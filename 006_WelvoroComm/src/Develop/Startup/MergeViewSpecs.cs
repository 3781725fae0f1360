using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Develop.Startup
{
    public class MergeViewSpecs
    {
        private StandardFormViewSpec m_objectView;
        private StringViewSpec m_strContView;
        private StringViewSpec m_strCompView;
        private StringComm m_compDetail;
        private StringComm m_contDetail; 
        private Welvoro.Comm.Gui.ViewSpecs.ObjectItemViewSpec m_objectPanel;

        public void AddDialogs(ICommContext context)
        {
            // Expects the first entry under "Dialogs" to hold a "CommonDialogs" spec; a missing
            // entry throws rather than skipping.
            IViewSpec commonViewSpecs
                = (IViewSpec)((IViewSpec)((IGuiSpecSystem)context.CurrentApplication["Dialogs"])[0])["CommonDialogs"];
            m_objectView = new StandardFormViewSpec();
            // The dialog is built fully before it is registered, so it is never listed half built.
            this.BuildInfoDialog(true, context);
            commonViewSpecs.Add("ObjectInfoDialog", m_objectView);
        }

        /// <summary>
        /// Raises the dialog above the main window, which is shown after the dialog.
        /// </summary>
        public void BringToFront()
        {
            ((IForm)m_objectView.ControlProxy).BringToFront();
        }

        public void BuildInfoDialog(bool asNew, ICommContext context)
        {
            // Only a new dialog gets its panel and full build; otherwise the existing specs are
            // refreshed, laid out and activated again.
            if (asNew)
            {
                m_objectView.Name = "Object Item Info";
                m_objectView.FormButtonType = StandardFormButtonType.CloseOnly;
                m_objectView.FormSizeType = StandardFormSizeType.Medium;

                m_objectPanel = new Welvoro.Comm.Gui.ViewSpecs.ObjectItemViewSpec();
                // The panel is a tab page: it goes into a tab control on the form.
                TabsViewSpec tabs = new TabsViewSpec();
                tabs.Add(m_objectPanel);
                m_objectView.Add(tabs);

                // The lifecycle steps run in this order so that specs are built before they are
                // initialized, specs exist before controls are built, and controls exist before
                // reset.
                m_objectView.BuildSpec(context, true);
                m_objectView.InitializeSpec(context, true);
                m_objectView.UpdateSpec(context, true);
                m_objectView.Rebuild(context, true);
                m_objectView.InitializeControl(context, true);
                m_objectView.Reset(context, true);
            }
            m_objectView.RefreshValues(context, true);
            m_objectView.PerformLayout(context, true);
            m_objectView.Activate(context, true);
        }

    }
}
